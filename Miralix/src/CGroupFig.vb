''' <summary>
''' Treats a list of CFigure items as one group, with a separate frame figure, m_Fig, sized to the
''' union of the items' selection rectangles. Activate, or SetItemList then SetFigure, must run
''' before moving or drawing, because those methods use both the list and m_Fig; SetItemList also
''' points every item's m_GroupParent at this group. MoveGroup applies a drag or rotation to each
''' item and then to the frame, and m_dAngle accumulates rotation. Draw renders each item onto the
''' bitmap graphics, and optionally the main graphics, under that rotation, then draws the frame
''' last. Clear and Dispose release the frame but not the items.
''' </summary>
Public Class CGroupFig
    Implements IDisposable

    ''' <summary>
    ''' Holds the caller's ArrayList by reference (SetItemList stores it and GetFigures returns it),
    ''' so outside changes to that list change the group.
    ''' </summary>
    Private m_ItemList As ArrayList
    ''' <summary>
    ''' Accumulated group rotation in radians, since Draw passes it through RadianToDegree before
    ''' rotating.
    ''' </summary>
    Public m_dAngle As Double = 0.0
    Public m_moveX, m_moveY As Single
    Public m_scaleX, m_scaleY As Single
    Public m_Fig As CFigure
    Public m_bDrawOK As Boolean

    Public Sub New()
        InitValue()
    End Sub

    ''' <summary>
    ''' Reports the smallest item width and the smallest item height independently, so they can come
    ''' from different items; with items of 40x10 and 20x30 the result is 20x10. An empty list
    ''' leaves both at Single.MaxValue.
    ''' </summary>
    Public Sub GetMiniWidth(ByRef minW As Single, ByRef minH As Single)
        Dim w = Single.MaxValue, h = Single.MaxValue
        Dim fg As CFigure
        For Each fg In m_ItemList
            If w > fg.m_Rect.Width Then w = fg.m_Rect.Width
            If h > fg.m_Rect.Height Then h = fg.m_Rect.Height
        Next
        minW = w
        minH = h
    End Sub
    Public Function GetFigures() As ArrayList
        Return m_ItemList
    End Function
    Public Sub SetNewItem()
        m_ItemList = New ArrayList()
    End Sub

    ''' <summary>
    ''' The list must be set first because SetFigure computes the frame bounds from it.
    ''' </summary>
    Public Sub Activate(itemList As ArrayList, rtcur As System.Drawing.Size)
        SetItemList(itemList)
        SetFigure(rtcur)
    End Sub
    Public Sub SetItemList(itemList As ArrayList)
        m_ItemList = itemList
        Dim fg As CFigure
        For Each fg In m_ItemList
            fg.m_GroupParent = Me
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the frame from the current union rectangle, disposing any previous frame first.
    ''' Both work-area sizes get the same value, so ReMakeFigure's scale ratio starts at 1. CInt
    ''' rounds the right and bottom edges to the nearest integer (halves go to even), so m_ptEnd can
    ''' differ from the float rectangle by up to half a pixel.
    ''' </summary>
    Public Sub SetFigure(rtcur As System.Drawing.Size)
        Dim rt As RectangleF = GetSelectRect()

        If m_Fig IsNot Nothing Then
            m_Fig.Dispose()
        End If
        m_Fig = New CFigure()
        m_Fig.m_Rect = rt
        m_Fig.m_nMode = 6
        m_Fig.m_nSubMode = 31
        m_Fig.m_ptStart = rt.Location
        m_Fig.m_ptEnd = New Point(CInt(rt.Right), CInt(rt.Bottom))
        m_Fig.m_WorkAreaCur = rtcur
        m_Fig.m_WorkAreaOrg = rtcur
        m_Fig.m_bSelected = True
        m_Fig.MakeFigure()
    End Sub


    ''' <summary>
    ''' Only the rotation changes here: the angle from GetAngle is added to m_dAngle and copied to
    ''' the frame, and the items are left as they are. When GetAngle reports failure, nothing
    ''' changes and False is returned.
    ''' </summary>
    Public Function MoveGroupLast(ByVal moveMode As Integer, ByVal e As Point, ByVal s As Point, ByVal cPt As System.Drawing.PointF, ByVal selRect As RectangleF) As Boolean
        '自体を移動
        Dim dAngle As Double

        If TalreLor.CUtil.GetAngle(e, s, cPt, dAngle) Then
            m_dAngle += dAngle
            m_Fig.m_dFigAngle = m_dAngle
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Moves the frame alone; the items are not touched, and the result is always True.
    ''' </summary>
    Public Function MoveOnlyMe(ByVal moveMode As Integer, ByVal e As PointF, ByVal s As PointF, ByVal cPt As System.Drawing.PointF, ByVal selRect As RectangleF) As Boolean

        m_Fig.MoveFigure(moveMode, e, s, cPt)
        Return True
    End Function
    ''' <summary>
    ''' Stops at the first item whose m_nMode is 18; an empty list gives False.
    ''' </summary>
    Public Function IsExistImage() As Boolean
        Dim It As CFigure
        Dim bRet As Boolean = False
        For Each It In m_ItemList
            If It.m_nMode = 18 Then
                bRet = True
                Exit For
            End If
        Next

        Return bRet
    End Function
    Public Function MoveGroup(ByVal moveMode As Integer, ByVal e As PointF, ByVal s As PointF, ByVal cPt As System.Drawing.PointF, ByVal selRect As RectangleF, ByVal bIsoTrope As Boolean) As Boolean
        Dim dAngle As Double
        ' In rotation mode the frame gets only the new angle, not a new rectangle, and every item
        ' is moved with the isotropic flag forced to False.
        If moveMode = CFigure.TYPE_ROTATE Then
            If TalreLor.CUtil.GetAngle(e, s, cPt, dAngle) Then
                m_dAngle += dAngle
                m_Fig.m_dFigAngle = m_dAngle
            End If
            Dim It As CFigure
            For Each It In m_ItemList
                It.MoveFigureGroup(moveMode, e, s, cPt, selRect, False)
                It.MakeFigure()
            Next
        Else
            Select Case (moveMode)
                ' Corner and edge handles LOC1 to LOC8 skip the frame's feasibility check. For any
                ' other mode, a refusal from IsAbleMoveFigureGroup returns False before any item
                ' moves, so the group never moves part way.
                Case CFigure.TYPE_LOC1, CFigure.TYPE_LOC2, CFigure.TYPE_LOC3, CFigure.TYPE_LOC4, CFigure.TYPE_LOC5, CFigure.TYPE_LOC6, CFigure.TYPE_LOC7, CFigure.TYPE_LOC8
                Case Else
                    If m_Fig.IsAbleMoveFigureGroup(moveMode, e, s, cPt, selRect, 0) = False Then
                        ConsoleWriteLine("IsAbleMoveFigureGroup FAIL TOO")
                        Return False
                    End If
            End Select

            Dim It As CFigure
            For Each It In m_ItemList
                It.MoveFigureGroup(moveMode, e, s, cPt, selRect, bIsoTrope)
                It.MakeFigure()
            Next
            ' The isotropic path keeps the frame at the aspect of selRect. LOC1 to LOC4 derive dx
            ' from the vertical drag: a 200x100 selRect with dy = 10 gives dx = 20. LOC5 to LOC8
            ' derive dy from dx: dx = 20 gives dy = 10. Both need a nonzero selRect side, and any
            ' other mode leaves dx and dy at 0.
            If bIsoTrope Then
                Dim dy, dx As Double
                Select Case (moveMode)
                    Case CFigure.TYPE_LOC1, CFigure.TYPE_LOC2, CFigure.TYPE_LOC3, CFigure.TYPE_LOC4
                        dy = e.Y - s.Y
                        dx = dy * (selRect.Width / selRect.Height)
                    Case CFigure.TYPE_LOC5, CFigure.TYPE_LOC6, CFigure.TYPE_LOC7, CFigure.TYPE_LOC8
                        dx = e.X - s.X
                        dy = dx * (selRect.Height / selRect.Width)
                End Select
                m_Fig.MoveRectWithImage(moveMode, dx, dy, 0.0, 0.0, 0)
            Else
                m_Fig.MoveFigure(moveMode, e, s, cPt)
            End If
            m_Fig.MakeFigure()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Outlines the current union in red, rounded to whole pixels, without changing the frame.
    ''' </summary>
    Public Sub ReMakeFigure2(ByVal gr As Graphics)
        Dim rtf As RectangleF = Me.GetSelectRect()
        gr.DrawRectangle(Pens.Red, Rectangle.Round(rtf))
    End Sub
    ''' <summary>
    ''' Rescales the union from the current work area back to the original one. "/" on the Integer
    ''' sizes yields a Double, so the ratio is not truncated: with an original width of 1000, a
    ''' current width of 500 and X = 50, X becomes 100. The frame's angle and mode are left as they
    ''' are.
    ''' </summary>
    Public Sub ReMakeFigure()
        Dim rtf As RectangleF = Me.GetSelectRect()
        rtf.X = CSng(rtf.X * (m_Fig.m_WorkAreaOrg.Width / m_Fig.m_WorkAreaCur.Width))
        rtf.Width = CSng(rtf.Width * (m_Fig.m_WorkAreaOrg.Width / m_Fig.m_WorkAreaCur.Width))
        rtf.Y = CSng(rtf.Y * (m_Fig.m_WorkAreaOrg.Height / m_Fig.m_WorkAreaCur.Height))
        rtf.Height = CSng(rtf.Height * (m_Fig.m_WorkAreaOrg.Height / m_Fig.m_WorkAreaCur.Height))
        m_Fig.m_Rect = rtf
        m_Fig.m_ptStart = rtf.Location
        m_Fig.m_ptEnd = New Point(CInt(rtf.Right), CInt(rtf.Bottom))
    End Sub

    ''' <summary>
    ''' The first item seeds the union so that the default empty rectangle at the origin is not
    ''' merged in. An empty list returns an all-zero RectangleF, and the method needs a list, so it
    ''' cannot run after Clear.
    ''' </summary>
    Function GetSelectRect() As RectangleF
        Dim nCount As Integer = 0, rRect0 As RectangleF, rr As RectangleF
        Dim item As CFigure
        For Each item In m_ItemList
            rr = item.GetSelectRectWithRate()
            If nCount = 0 Then
                rRect0 = rr
            End If
            rRect0 = RectangleF.Union(rr, rRect0)
            nCount += 1
        Next
        Return rRect0
    End Function

    ''' <summary>
    ''' Needs a list from SetNewItem or SetItemList. It neither sets m_GroupParent nor refreshes the
    ''' frame, so call SetFigure afterwards if the bounds must follow.
    ''' </summary>
    Public Sub Add(ByVal fg As CFigure)
        m_ItemList.Add(fg)
    End Sub

    ''' <summary>
    ''' Drops the list reference without disposing the items. Afterwards IsExistGroup returns False
    ''' and the angle, offsets and scales are reset.
    ''' </summary>
    Public Sub Clear()
        If m_Fig IsNot Nothing Then
            m_Fig.Dispose()
        End If

        m_Fig = Nothing
        m_ItemList = Nothing
        InitValue()
    End Sub
    Public Sub InitValue()
        m_dAngle = 0.0
        m_moveX = 0
        m_moveY = 0
        m_scaleX = 1.0F
        m_scaleY = 1.0F
    End Sub

    ''' <summary>
    ''' Draws onto the bitmap graphics only; with grMain set to Nothing, the main and layer steps
    ''' are skipped.
    ''' </summary>
    Sub Draw(ByRef grBmp As System.Drawing.Graphics, mainEditPnl As Control, mainDrawPnl As Control)
        Me.Draw(Nothing, grBmp, Nothing, Nothing, mainEditPnl, mainDrawPnl, Nothing)
    End Sub
    Sub DrawOnlyTransForm(grSrc As Graphics, grTarget As Graphics, moveX As Single, moveY As Single, scaleX As Single, scaleY As Single, angle As Single, ptCenter As PointF)
        If angle <> 0 Then
            grTarget.TranslateTransform(ptCenter.X, ptCenter.Y)
            grTarget.RotateTransform(CSng(TalreLor.CUtil.RadianToDegree(angle)))
            grTarget.TranslateTransform(-ptCenter.X, -ptCenter.Y)
        End If
        If angle <> 0 Then
            grTarget.ResetTransform()
        End If

    End Sub
    Sub Draw(ByRef grMain As System.Drawing.Graphics, ByRef grBmp As System.Drawing.Graphics, ByRef grLayer As Graphics, ByRef bmpLayer As Bitmap, mainEditPnl As Control, mainDrawPnl As Control, imgattr As System.Drawing.Imaging.ImageAttributes)
        Dim fig As CFigure = Nothing

        ' Rotates about the frame centre. grBmp takes the centre of a copy converted by
        ' PointToEditLayer, while grMain takes m_Fig's own centre, matching how items are drawn
        ' onto each surface below.
        If Me.m_dAngle <> 0 Then
            fig = New CFigure()
            Me.m_Fig.CopyTo(fig)
            fig.PointToEditLayer(mainEditPnl, mainDrawPnl)

            Dim pt As System.Drawing.PointF = fig.GetCenterPointWithRate()
            grBmp.TranslateTransform(pt.X, pt.Y)
            grBmp.RotateTransform(CSng(TalreLor.CUtil.RadianToDegree(Me.m_dAngle)))
            grBmp.TranslateTransform(-pt.X, -pt.Y)

            If grMain IsNot Nothing Then
                pt = Me.m_Fig.GetCenterPointWithRate()
                grMain.TranslateTransform(pt.X, pt.Y)
                grMain.RotateTransform(CSng(TalreLor.CUtil.RadianToDegree(Me.m_dAngle)))
                grMain.TranslateTransform(-pt.X, -pt.Y)
            End If
            fig.Dispose()
            fig = Nothing
        End If
        Dim pathBmp As System.Drawing.Drawing2D.GraphicsState = Nothing
        Dim pathMain As System.Drawing.Drawing2D.GraphicsState = Nothing
        ' The state is saved after the rotation, so restoring it after each item undoes whatever
        ' that item changed and keeps the group rotation. Saving again after each restore gives
        ' the next item a fresh state to return to.
        pathBmp = grBmp.Save()
        If grMain IsNot Nothing Then
            pathMain = grMain.Save()
        End If
        Dim bExistImage As Boolean = False
        Dim bExistSen As Boolean = False
        Dim bFirst As Boolean = True
        Dim fig0 As CFigure
        Dim i As Integer
        Dim It As CFigure
        Dim _List As ArrayList
        ' In stream mode each item's m_idx is overwritten with its list position, and a temporary
        ' copy is sorted with PairComparer. The group's own order stays as it was.
        If Module_Network.m_bStreamConnect Then
            _List = New ArrayList()
            i = 0
            For Each It In m_ItemList
                It.m_idx = i

                _List.Add(It)
                i += 1
            Next

            _List.Sort(New PairComparer)
        Else
            _List = m_ItemList
        End If
        ' Each item is drawn twice: the original onto grMain, and a copy converted to edit-layer
        ' coordinates onto grBmp. The copy is disposed every pass.
        For Each It In _List
            fig0 = It
            fig = New CFigure()
            fig0.CopyTo(fig)
            fig.PointToEditLayer(mainEditPnl, mainDrawPnl)
            If fig0.m_nMode = 18 Then
                bExistImage = True
            End If
            If fig0.m_nMode = 9 Then
                bExistSen = True
            End If

            If grMain IsNot Nothing Then
                ' Mode 91 items are drawn into the layer bitmap, which is then composited over the
                ' whole draw-panel area of grMain through imgattr.
                If fig0.m_nMode = 91 Then
                    fig0.DrawFigure(grLayer, True, mainEditPnl, mainDrawPnl, False, False, True, False)
                    grMain.DrawImage(bmpLayer, New Rectangle(0, 0, mainDrawPnl.Width, mainDrawPnl.Height) _
                                        , 0, 0, mainDrawPnl.Width, mainDrawPnl.Height, GraphicsUnit.Pixel, imgattr)
                    'レーザーの場合は別にクリア
                    grLayer.Clear(Color.Transparent)
                Else
                    fig0.DrawFigure(grMain, False, mainEditPnl, mainDrawPnl, True, False, True, False)
                End If
            End If
            fig.DrawFigure(grBmp, False, mainEditPnl, mainDrawPnl, True, False, True, False)
            grBmp.Restore(pathBmp)
            pathBmp = grBmp.Save()
            If grMain IsNot Nothing Then
                grMain.Restore(pathMain)
                pathMain = grMain.Save()
            End If
            fig.Dispose()
            fig = Nothing
        Next

        ' ResetTransform returns to identity rather than to the transform the caller had before
        ' Draw, so the frame below is drawn without the group rotation.
        If Me.m_dAngle <> 0 Then
            grBmp.ResetTransform()
            If grMain IsNot Nothing Then
                grMain.ResetTransform()
            End If
        End If

        ' The frame is drawn last and onto grBmp only, with sub-mode 9 when any item has mode 9
        ' and 18 otherwise, even if no item has mode 18. Nothing is drawn for an empty group.
        If _List.Count > 0 Then
            fig = New CFigure()
            Me.m_Fig.CopyTo(fig)
            fig.PointToEditLayer(mainEditPnl, mainDrawPnl)
            If bExistSen Then
                fig.m_nSubMode = 9
            Else
                fig.m_nSubMode = 18
            End If
            fig.DrawFigure(grBmp, False, mainEditPnl, mainDrawPnl, True, True, True, True)
            fig.Dispose()
            fig = Nothing
        End If
        ' Only the temporary sorted list is cleared; the group's items stay in m_ItemList.
        If Module_Network.m_bStreamConnect Then
            _List.Clear()
            _List = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Draws only the frame onto grBmp. The rotation set up here is reset before anything is drawn.
    ''' </summary>
    Sub Draw2(ByRef grMain As System.Drawing.Graphics, ByRef grBmp As System.Drawing.Graphics, ByRef grLayer As Graphics, ByRef bmpLayer As Bitmap, mainEditPnl As Control, mainDrawPnl As Control, imgattr As System.Drawing.Imaging.ImageAttributes)

        If Me.m_dAngle <> 0 Then
            Dim fig As CFigure = Nothing
            fig = New CFigure()
            Me.m_Fig.CopyTo(fig)
            fig.PointToEditLayer(mainEditPnl, mainDrawPnl)

            Dim pt As System.Drawing.PointF = fig.GetCenterPointWithRate()
            grBmp.TranslateTransform(pt.X, pt.Y)
            grBmp.RotateTransform(CSng(TalreLor.CUtil.RadianToDegree(Me.m_dAngle)))
            grBmp.TranslateTransform(-pt.X, -pt.Y)

            If grMain IsNot Nothing Then
                pt = Me.m_Fig.GetCenterPointWithRate()
                grMain.TranslateTransform(pt.X, pt.Y)
                grMain.RotateTransform(CSng(TalreLor.CUtil.RadianToDegree(Me.m_dAngle)))
                grMain.TranslateTransform(-pt.X, -pt.Y)
            End If
            fig.Dispose()
            fig = Nothing
        End If
        Dim pathBmp As System.Drawing.Drawing2D.GraphicsState = Nothing
        Dim pathMain As System.Drawing.Drawing2D.GraphicsState = Nothing
        pathBmp = grBmp.Save()
        If grMain IsNot Nothing Then
            pathMain = grMain.Save()
        End If
        Dim bExistImage As Boolean = False
        Dim bExistSen As Boolean = False
        Dim bFirst As Boolean = True

        If Me.m_dAngle <> 0 Then
            grBmp.ResetTransform()
            If grMain IsNot Nothing Then
                grMain.ResetTransform()
            End If
        End If

        ' The frame copy keeps the sub-mode it got from m_Fig, because neither flag is set earlier
        ' in this method.
        If m_ItemList.Count > 0 Then
            Dim fig As CFigure = New CFigure()
            Me.m_Fig.CopyTo(fig)
            fig.PointToEditLayer(mainEditPnl, mainDrawPnl)
            If bExistImage Then
                fig.m_nSubMode = 18
            End If
            If bExistSen Then
                fig.m_nSubMode = 9
            End If
            fig.DrawFigure(grBmp, False, mainEditPnl, mainDrawPnl, True, True, True, True)
            fig.Dispose()
            fig = Nothing
        End If
    End Sub
    ''' <summary>
    ''' True from the first SetFigure until Clear. Dispose does not set m_Fig to Nothing, so the
    ''' result stays True after disposal.
    ''' </summary>
    Public Function IsExistGroup() As Boolean
        If m_Fig IsNot Nothing Then
            Return True
        End If
        Return False
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the frame is disposed, and only on an explicit Dispose call; the items belong to
        ' the list's owner. Repeated calls do nothing once disposedValue is set.
        If Not Me.disposedValue Then
            If disposing Then
                If m_Fig IsNot Nothing Then
                    m_Fig.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
