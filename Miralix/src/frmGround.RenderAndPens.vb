' Picks the board file to open at startup and draws pen strokes as they are captured. It also
' switches the form between pen, highlighter, brush, shape and ink-recognition modes. A startup
' link passed on the command line is split into an invite code, password and server fields;
' otherwise the last-opened book comes from SQLite. The incremental renderers share m_Stroke,
' renderIdx, m_DrawPen, m_GrBmp and m_bStreamInvalidateNeed with the input handlers, and they draw
' one curve per two new points through the four newest samples. Each mode setter calls
' SetModeChange first, then applies cursor, colour, thickness and SetConfigPen against the shared
' myInk overlay.
#Region "Imports statements"

Imports System.IO
Imports System.Math
Imports System.Threading
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports System.Windows.Forms.Form
Imports System.Drawing.Bitmap
Imports System.Drawing.Image
Imports System.Drawing.Point
Imports System.Drawing.Color
Imports System.Drawing.Font
Imports System.Windows.Forms.DataGrid
Imports System.Windows.Forms

Imports Evernote.EDAM.Type
Imports Evernote.EDAM.UserStore
Imports Evernote.EDAM.NoteStore


Imports BizCom.CBizCom
Imports TalreLor.CUtil
Imports OfficeMan.vbWord
Imports OfficeMan.vbExcel
Imports OfficeMan.vbPowerPoint
Imports gCursor.CGCursor


#End Region

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements Microsoft.StylusInput.IStylusAsyncPlugin

    ''' <summary>
    ''' Used as the Y coordinate of the mouse-down point when ink recognition starts.
    ''' </summary>
    Private Const INCRE_SIZE_H As Integer = 200


    ''' <summary>
    ''' With arguments, the command line is either an invite link (recognised by "meetingId") or a
    ''' file path in args(1). Without arguments, or after an invite, the last-opened book is used.
    ''' An empty result creates and saves a new board unless bDelaySave is set.
    ''' </summary>
    Public Sub OpenInitFile(Optional bDelaySave As Boolean = False)
        Dim filename As String
        Dim args As String() = Environment.GetCommandLineArgs()
        filename = String.Empty
        If args.Length > 1 Then
            '여기는 초대받아서 들어오는것
            Dim arg As String = String.Empty
            For Each item As String In args
                arg = String.Format("{0}@{1}", arg, item)
            Next

            If arg.Contains("meetingId") Then
                ' Cuts off everything before the URL scheme prefix, found by searching a
                ' lowercased copy of the same text.
                m_sInvitePwd = arg.Remove(0, arg.ToLower().IndexOf("miralixstream://"))
                ' The whole remainder is lowercased, so the code and password extracted below are
                ' always lowercase.
                m_sInvitePwd = m_sInvitePwd.ToLower.Replace("miralixstream:///?", "")
                Dim code As String = String.Empty
                If Not String.IsNullOrEmpty(m_sInvitePwd) Then
                    ' The number of '+'-separated fields picks the layout: 1 = code; 2 = code,
                    ' password; 3 = code, server IP, m_sInvitePopt; 4 = code, password, server IP,
                    ' m_sInvitePopt. For example, "abc123def+pw" gives code "abc123def" and
                    ' password "pw".
                    Dim openInfoArr = m_sInvitePwd.Split("+")
                    Dim i As Integer = 0
                    If openInfoArr.Length = 1 Then
                        '코드만 넘어온경우
                        For Each info As String In openInfoArr
                            Select Case i
                                Case 0
                                    code = info
                                Case Else

                            End Select

                            ' m_sInvitePwd still holds the whole remainder here, so it is cleared
                            ' because this layout carries no password.
                            m_sInvitePwd = ""
                            i += 1
                        Next

                    ElseIf openInfoArr.Length = 2 Then
                        For Each info As String In openInfoArr
                            Select Case i
                                Case 0
                                    code = info
                                Case 1
                                    m_sInvitePwd = info
                            End Select
                            i += 1
                        Next
                    ElseIf openInfoArr.Length = 3 Then
                        For Each info As String In openInfoArr
                            Select Case i
                                Case 0
                                    code = info
                                Case 1
                                    m_sInviteSvrIp = info
                                Case 2
                                    m_sInvitePopt = info
                            End Select
                            i += 1
                            ' The three-field layout has no password either, so the remainder held
                            ' in m_sInvitePwd is discarded.
                            m_sInvitePwd = ""
                        Next
                    ElseIf openInfoArr.Length = 4 Then
                        For Each info As String In openInfoArr
                            Select Case i
                                Case 0
                                    code = info
                                Case 1
                                    m_sInvitePwd = info
                                Case 2
                                    m_sInviteSvrIp = info
                                Case 3
                                    m_sInvitePopt = info
                            End Select
                            i += 1
                        Next
                    End If

                End If

                ' Only a nine-character code is kept under UserCode; any other length clears the
                ' stored value.
                If code.Length = 9 Then
                    SetRegistryKey("UserCode", code)
                Else
                    SetRegistryKey("UserCode", "")
                End If
                ' An invite still opens the last book; the invite flags set next are all that
                ' distinguish this path.
                filename = GetOpenInitFile() '마지막으로 오픈한 파일을 가져온다.

                m_bInviteStream = True
                m_sInviteStreamCode = code
            Else
                filename = args(1)
            End If
        Else
            '마지막으로 오픈한 파일을 가져온다.
            filename = GetOpenInitFile()
        End If
        ' No file to open: the current board is stored through DoTimeTravel, the preview is
        ' refreshed, and it is saved as a new file. m_bModified stays True when saving fails.
        If String.IsNullOrEmpty(filename) Then
            frmMDI.SaveAsMenu_Enabled(False)

            DoTimeTravel(BoardSave, True, True)
            RefreshPreview(True, True)
            ' Returns before saving, leaving m_bModified as it was.
            If bDelaySave Then Exit Sub

            If SaveNewFile(False) = True Then
                m_bModified = False
            Else
                m_bModified = True
            End If
        Else
            frmMDI.SaveAsMenu_Enabled(True)

            ' Pages are closed before the new book opens. The directory is matched by exact string
            ' comparison with DEFAULT_PATH\BroadCasts, and a match goes through the broadcast
            ' selection instead of the normal book selection.
            Call CloseAllPage(False)
            If System.IO.Path.GetDirectoryName(filename) = String.Format("{0}\{1}", DEFAULT_PATH, "BroadCasts") Then
                frmMDI.SelectBroadcastBook(filename)
                Call frmMDI.OpenBroadCastFileSelect(filename)
            Else
                frmMDI.SelectBook(filename)
                Call frmMDI.OpenFileSelect(filename)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Same startup flow as OpenInitFile without command-line parsing. A last book found in the
    ''' BroadCasts folder is not opened; it is handled like no file at all, so a new board is
    ''' created and saved.
    ''' </summary>
    Public Sub OpenInitFile2(Optional bDelaySave As Boolean = False)
        Dim filename As String
        filename = String.Empty
        '마지막으로 오픈한 파일을 가져온다.
        filename = GetOpenInitFile()

        If String.IsNullOrEmpty(filename) Then
            frmMDI.SaveAsMenu_Enabled(False)

            DoTimeTravel(BoardSave, True, True)
            RefreshPreview(True, True)
            If bDelaySave Then Exit Sub

            If SaveNewFile(False) = True Then
                m_bModified = False
            Else
                m_bModified = True
            End If
        Else
            frmMDI.SaveAsMenu_Enabled(True)

            Call CloseAllPage(False)
            If System.IO.Path.GetDirectoryName(filename) = String.Format("{0}\{1}", DEFAULT_PATH, "BroadCasts") Then
                Console.WriteLine("Old wrong data")
                frmMDI.SaveAsMenu_Enabled(False)

                DoTimeTravel(BoardSave, True, True)
                RefreshPreview(True, True)
                If bDelaySave Then Exit Sub

                If SaveNewFile(False) Then
                    m_bModified = False
                Else
                    m_bModified = True
                End If

            Else
                frmMDI.SelectBook(filename)
                Call frmMDI.OpenFileSelect(filename)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the last-open book record in SQLite and returns DEFAULT_PATH plus the first file
    ''' row of that book. When there is no record, or the file is gone, it falls back to
    ''' GetLastBookPath. A book with no file rows has its open-info row deleted and the lookup
    ''' restarts at LABreak, so each pass removes one stale record.
    ''' </summary>
    Private Function GetOpenInitFile() As String
        Dim filename As String
        filename = String.Empty
        Dim sqlite As DataTable

LABreak:
        sqlite = SqliteHelper.GetLastOpenBookInfo()
        If sqlite Is Nothing Then
            filename = GetLastBookPath()
        Else
            Dim bookId = sqlite.Rows(0)("bookId").ToString()

            Dim fileSqlite = SqliteHelper.SelectFileTableToBookID(bookId)
            If fileSqlite.Rows.Count > 0 Then
                ' Plain string concatenation, so any separator between DEFAULT_PATH and the stored
                ' FilePath must come from the stored value.
                filename = DEFAULT_PATH + fileSqlite.Rows(0)("FilePath")

                If File.Exists(filename) = False Then
                    filename = GetLastBookPath()
                End If
            Else
                '이 책에 속한것이 없음
                SqliteHelper.DeleteBookOpenInfoTableToBookID(bookId)
                GoTo LABreak
            End If
        End If
        Return filename
    End Function

    ''' <summary>
    ''' Draws the whole current stroke in one call and repaints only its bounding box grown by the
    ''' pen width. For example, points (10,20) and (40,5) with width 3 give (10,5,30,15) inflated to
    ''' (7,2,36,21). The ±99999 starting values let the first point set every bound.
    ''' </summary>
    Public Sub DoRenderNormal()
        If m_Stroke Is Nothing Then Exit Sub
        Dim rcInval As Rectangle
        Dim nCount As Integer
        Dim dX As Integer = 99999
        Dim bX As Integer = -99999
        Dim dY As Integer = 99999
        Dim bY As Integer = -99999
        Dim ptTmp As PointF
        Dim pcTmp As Pen = m_DrawPen

        nCount = m_Stroke.m_ItemList.Count
        For i As Integer = 0 To nCount - 1
            ptTmp = m_Stroke.GetItemPoint(i)
            If dX > ptTmp.X Then dX = ptTmp.X
            If bX < ptTmp.X Then bX = ptTmp.X
            If dY > ptTmp.Y Then dY = ptTmp.Y
            If bY < ptTmp.Y Then bY = ptTmp.Y
        Next

        ' While a stream is connected the stroke goes into m_GrBmp; otherwise into m_GrLayer.
        If m_bStreamConnect Then
            m_Stroke.DrawNormal(m_GrBmp, pcTmp)
        Else
            m_Stroke.DrawNormal(m_GrLayer, pcTmp)
        End If

        rcInval = New Rectangle(dX, dY, bX - dX, bY - dY)
        rcInval.Inflate(pcTmp.Width, pcTmp.Width)

        picMain.Invalidate(rcInval)
    End Sub

    Public Sub DoRenderHPen()
        DoRenderHPen(False)
    End Sub

    ''' <summary>
    ''' Incremental highlighter drawing on m_GrLayer. renderIdx is the index of the newest sample,
    ''' and a curve is drawn only on odd indices (or on the last call) through the four newest
    ''' points. renderIdxSave records the index that was rendered.
    ''' </summary>
    Public Sub DoRenderHPen(ByVal bLast As Boolean)
        If m_Stroke Is Nothing Then Exit Sub
        Dim rcInval As Rectangle
        Dim dX As Integer
        Dim bX As Integer
        Dim dY As Integer
        Dim bY As Integer
        dX = 99999
        bX = -99999
        dY = 99999
        bY = -99999
        Dim pcTmp As Pen = m_DrawPen
        Dim stkTmp As CPNFStroke = m_Stroke
        Dim nIdx As Integer = renderIdx

        ' With fewer than four samples nothing is drawn during capture; only the final call draws
        ' the whole short stroke and repaints the full control.
        If nIdx < 3 Then
            If bLast = True Then
                stkTmp.DrawNormal(m_GrLayer, pcTmp)
                picMain.Invalidate()
            End If
        Else
            Dim aPt(3) As PointF
            Dim nOrd As Integer
            ' The remainder of nIdx / 2 sets the rhythm of one curve per two samples. For example,
            ' nIdx 5 gives remainder 1, so points 5, 4, 3 and 2 are drawn, while nIdx 6 is skipped
            ' unless it is the last call.
            Math.DivRem(nIdx, 2, nOrd)
            If nOrd = 0 And bLast = False Then Exit Sub

            For i As Integer = 0 To 3
                ' aPt(0) is the newest sample and aPt(3) the oldest of the four.
                aPt(i) = stkTmp.GetItemPoint(nIdx - i)
                If dX > aPt(i).X Then dX = aPt(i).X
                If bX < aPt(i).X Then bX = aPt(i).X
                If dY > aPt(i).Y Then dY = aPt(i).Y
                If bY < aPt(i).Y Then bY = aPt(i).Y
            Next

            stkTmp.DrawBezierQuard(m_GrLayer, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))

            If bLast = True Then
                ' On the final call a straight piece runs from the midpoint of the two newest
                ' samples to the newest one, so the stroke reaches its last sample.
                m_GrLayer.DrawLine(pcTmp, GetMidPoint(aPt(0), aPt(1)), aPt(0))
            End If
            ' A pending stream request forces one full repaint and clears the flag; otherwise only
            ' the bounds of the four points, padded by the pen width, are repainted.
            If m_bStreamInvalidateNeed = True Then
                picMain.Invalidate()
                m_bStreamInvalidateNeed = False
            Else
                rcInval = New Rectangle(dX, dY, bX - dX, bY - dY)
                rcInval.Inflate(pcTmp.Width, pcTmp.Width)

                picMain.Invalidate(rcInval)
            End If
            renderIdxSave = nIdx
        End If
    End Sub

    'MouseUp시 최종그림이 화면에 그려진다.
    Public Sub DoRender()
        DoRender(False, False)
    End Sub

    ''' <summary>
    ''' End point returned by the last DrawBezierQuard in DoRender. It is kept across calls because
    ''' a final call on an even index joins from the previous curve's end instead of drawing a new
    ''' curve.
    ''' </summary>
    Private ed As PointF

    ''' <summary>
    ''' Incremental pen or lasso drawing with the same two-sample rhythm as DoRenderHPen. A lasso
    ''' uses its own dotted pen on picEditLayer and mirrors into m_EditBmp. A normal stroke at a DPI
    ''' other than 96 draws into m_GrBmp and invalidates a region. At 96 DPI it draws straight onto
    ''' picMain and copies each piece into m_GrBmp (or m_EditBmp) so the backing bitmap matches the
    ''' screen.
    ''' </summary>
    Public Sub DoRender(ByVal bLast As Boolean, Optional bEditLasso As Boolean = False)
        Dim stkTmp As CPNFStroke = m_Stroke
        Dim nIdx As Integer = renderIdx
        Dim pcTmp As Pen
        Dim grTmp As Graphics = Nothing
        If bEditLasso Then
            ' This pen is created per call, and DisposeRenderTemp disposes it only in this lasso
            ' case; m_DrawPen is shared and must stay alive.
            pcTmp = New Pen(Color.FromArgb(255, 32, 149, 252), 2)
            pcTmp.StartCap = Drawing2D.LineCap.Round
            pcTmp.EndCap = Drawing2D.LineCap.Round
            pcTmp.LineJoin = Drawing2D.LineJoin.Round
            pcTmp.DashStyle = Drawing2D.DashStyle.Dot
            grTmp = picEditLayer.CreateGraphics()
        Else
            pcTmp = m_DrawPen
            If GLOBAL_DPIX <> 96 Then
                grTmp = m_GrBmp
            Else
                grTmp = picMain.CreateGraphics()
            End If
        End If
        grTmp.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim aPt(3) As PointF

        If nIdx < 3 Then
            DisposeRenderTemp(grTmp, pcTmp, bEditLasso)
            Exit Sub
        ElseIf nIdx = 3 Then
            aPt(0) = stkTmp.GetItemPoint(0)
            aPt(1) = stkTmp.GetItemPoint(1)
            grTmp.DrawLine(pcTmp, aPt(0), GetMidPoint(aPt(0), aPt(1)))
            If GLOBAL_DPIX = 96 Then
                If bEditLasso Then
                    Dim g As Graphics = Graphics.FromImage(m_EditBmp)
                    g.DrawLine(pcTmp, aPt(0), GetMidPoint(aPt(0), aPt(1)))
                    g.Dispose()
                Else
                    m_GrBmp.DrawLine(pcTmp, aPt(0), GetMidPoint(aPt(0), aPt(1)))
                End If
            End If
        End If

        Dim nOrdQ As Integer
        Math.DivRem(nIdx, 2, nOrdQ)
        ' Even indices draw nothing until the last call; the temporary graphics are still released
        ' before returning.
        If nOrdQ = 0 And bLast = False Then
            DisposeRenderTemp(grTmp, pcTmp, bEditLasso)
            Exit Sub
        End If


        For i As Integer = 0 To 3
            aPt(i) = stkTmp.GetItemPoint(nIdx - i)
            ConsoleWriteLine("DoRender pt{0} = {1}", i, aPt(i))
        Next

        ' On the final call an odd index first draws the pending curve. The closing line then runs
        ' from ed (new or from the previous call) to the newest sample.
        If bLast Then
            If nOrdQ = 1 Then
                ed = stkTmp.DrawBezierQuard(grTmp, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
                If GLOBAL_DPIX = 96 Then
                    If bEditLasso Then
                        Dim g As Graphics = Graphics.FromImage(m_EditBmp)
                        ed = stkTmp.DrawBezierQuard(g, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
                        g.Dispose()
                    Else
                        ed = stkTmp.DrawBezierQuard(m_GrBmp, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
                    End If
                End If
            End If
            grTmp.DrawLine(pcTmp, ed, aPt(0))
            If GLOBAL_DPIX = 96 Then
                If bEditLasso Then
                    Dim g As Graphics = Graphics.FromImage(m_EditBmp)
                    g.DrawLine(pcTmp, ed, aPt(0))
                    g.Dispose()
                Else
                    m_GrBmp.DrawLine(pcTmp, ed, aPt(0))
                End If
            End If
        Else
            ed = stkTmp.DrawBezierQuard(grTmp, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
            If GLOBAL_DPIX = 96 Then
                If bEditLasso Then
                    Dim g As Graphics = Graphics.FromImage(m_EditBmp)
                    ed = stkTmp.DrawBezierQuard(g, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
                    g.Dispose()
                Else
                    ed = stkTmp.DrawBezierQuard(m_GrBmp, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
                End If
            End If
        End If

        ' Only the non-96 path drew off-screen, so it repaints the four points' bounds padded by
        ' pen width + 5 on each side. For example, x 10..50, y 20..30 and width 4 give padding 9
        ' and the rectangle (1,11,58,28).
        If GLOBAL_DPIX <> 96 Then
            If m_bStreamInvalidateNeed = True Then
                picMain.Invalidate()
                m_bStreamInvalidateNeed = False
            Else
                Dim xCenter As Integer
                Dim xMin As Integer = 9999999
                Dim yMin As Integer = 9999999
                Dim xMax As Integer = -9999999
                Dim yMax As Integer = -9999999

                For Each pot As PointF In aPt
                    If xMin > pot.X Then xMin = pot.X
                    If yMin > pot.Y Then yMin = pot.Y
                    If xMax < pot.X Then xMax = pot.X
                    If yMax < pot.Y Then yMax = pot.Y
                Next

                xCenter = (m_DrawPen.Width + 5)

                picMain.Invalidate(New Rectangle(xMin - xCenter, yMin - xCenter, xMax - xMin + 2 * xCenter, yMax - yMin + 2 * xCenter))
            End If
        Else
            ' At 96 DPI the pixels are already on screen, so a repaint happens only when the
            ' stream flag asks for it.
            If m_bStreamInvalidateNeed = True Then
                picMain.Invalidate()
                m_bStreamInvalidateNeed = False
            End If
        End If
        DisposeRenderTemp(grTmp, pcTmp, bEditLasso)
    End Sub

    ''' <summary>
    ''' Releases only what DoRender created: graphics other than the shared m_GrBmp, and the pen
    ''' only when it was the lasso pen.
    ''' </summary>
    Private Sub DisposeRenderTemp(grTmp As Graphics, pcTmp As Pen, bEditLasso As Boolean)
        If grTmp IsNot m_GrBmp Then grTmp.Dispose()
        If bEditLasso Then pcTmp.Dispose()
    End Sub

    ''' <summary>
    ''' Pressure brush drawing is handed to the stroke up to renderIdx, and renderIdxSave is
    ''' updated. At non-96 DPI the whole control is repainted on every call, because no bounds are
    ''' computed here.
    ''' </summary>
    Public Sub DoRenderBrush(bLast As Boolean)
        If m_Stroke Is Nothing Then Exit Sub
        Dim stkTmp As CPNFStroke = m_Stroke
        Dim pcTmp As Pen = m_DrawPen

        Dim idx As Integer
        Dim grTmp As Graphics
        Dim pots(1) As PointF
        idx = 0

        If GLOBAL_DPIX <> 96 Then
            grTmp = m_GrBmp
        Else
            grTmp = picMain.CreateGraphics
        End If
        grTmp.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim nIdx As Integer = renderIdx
        stkTmp.DrawBrushByPenPressure(grTmp, pcTmp, nIdx)
        If grTmp IsNot m_GrBmp Then grTmp.Dispose()

        renderIdxSave = nIdx
        If GLOBAL_DPIX <> 96 Then
            picMain.Invalidate()
        Else
            If m_bStreamInvalidateNeed = True Then
                picMain.Invalidate()
                m_bStreamInvalidateNeed = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the gesture guide from m_GestureStorke using iPenGestureCnt with the same two-sample
    ''' curve scheme. It uses a dark blue pen whose thickness comes from GetRealThick(2, …) on
    ''' m_WorkAreaOrg, or on the client size when that is empty. It draws on picEditLayer in modes
    ''' 96 and 71 and on picSub otherwise.
    ''' </summary>
    Public Sub DoRenderGestureGuide(ByVal bLast As Boolean)
        Dim stkTmp As CPNFStroke = m_GestureStorke
        Dim szTarget As Size = If(BoardSave.m_WorkAreaOrg = Size.Empty, picMain.ClientSize, BoardSave.m_WorkAreaOrg)
        Dim iThick As Single = Convert.ToSingle(GetRealThick(2, szTarget))
        Dim pcTmp As New Pen(Color.DarkBlue, iThick)
        pcTmp.StartCap = Drawing2D.LineCap.Round
        pcTmp.EndCap = Drawing2D.LineCap.Round
        pcTmp.LineJoin = Drawing2D.LineJoin.Round

        Dim grTmp As Graphics = Nothing
        If m_nMode = 96 Or m_nMode = 71 Then
            grTmp = picEditLayer.CreateGraphics
        Else
            grTmp = picSub.CreateGraphics
        End If

        grTmp.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim nIdx As Integer = iPenGestureCnt
        Dim aPt(3) As PointF
        If nIdx < 3 Then
            grTmp.Dispose()
            pcTmp.Dispose()
            Exit Sub
        ElseIf nIdx = 3 Then
            aPt(0) = stkTmp.GetItemPoint(0)
            aPt(1) = stkTmp.GetItemPoint(1)
            grTmp.DrawLine(pcTmp, aPt(0), GetMidPoint(aPt(0), aPt(1)))
        End If

        Dim nOrd As Integer
        Math.DivRem(nIdx, 2, nOrd)
        ' Even count, not last: the surface is reopened and disposed without drawing, and the call
        ' returns.
        If nOrd = 0 And bLast = False Then
            grTmp.Dispose()
            If m_nMode = 96 Or m_nMode = 71 Then
                grTmp = picEditLayer.CreateGraphics
            Else
                grTmp = picSub.CreateGraphics
            End If
            grTmp.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            grTmp.Dispose()
            pcTmp.Dispose()
            Exit Sub
        End If

        For i As Integer = 0 To 3
            aPt(i) = stkTmp.GetItemPoint(nIdx - i)
        Next

        If bLast = True Then
            If nOrd = 1 Then
                eg = stkTmp.DrawBezierQuard(grTmp, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
            End If
            ' eg keeps the previous curve's end, so a final call on an even count still closes
            ' from there to the newest point.
            grTmp.DrawLine(pcTmp, eg, aPt(0))
        Else
            eg = stkTmp.DrawBezierQuard(grTmp, pcTmp, aPt(0), aPt(1), aPt(2), aPt(3))
        End If

        If bLast = True Then
            ' The final call clears the surface to transparent, so the guide shows only while the
            ' gesture is being drawn.
            grTmp.Clear(Color.Transparent)
        End If
        grTmp.Dispose()
        pcTmp.Dispose()
    End Sub

    ''' <summary>
    ''' Curve end kept between DoRenderGestureGuide calls, the counterpart of ed.
    ''' </summary>
    Private eg As PointF

    Public Sub SetPen()
        SetPen(False)
    End Sub

    ''' <summary>
    ''' Switches to mode 90 with the overlay's ink mode off. It sets a null cursor unless hovering,
    ''' in which case the overlay's cursor is cleared. Then colour, thickness and SetConfigPen are
    ''' applied in that order.
    ''' </summary>
    Public Sub SetNEWPen(ByVal bSetBtnImage As Boolean)
        Call SetModeChange(90, 90, bSetBtnImage)

        Call SetInkMode(False)
        If g_Hovering = False Then
            Call SetNullCursor(True)
        Else
            myInk.Cursor = Nothing
        End If
        Call SetColor()
        Call SetThick()
        SetConfigPen()
    End Sub

    Public Sub SetPen(ByVal bSetBtnImage As Boolean)
        SetNEWPen(bSetBtnImage)
    End Sub


    ''' <summary>
    ''' On enable, the current mode and sub-mode are saved for restoring, mode 11 is set, and a
    ''' board screenshot is stretched as picSub's background. A new InkCollector on picSub then
    ''' draws 100-unit opaque ball strokes in the pen colour. On disable, the saved mode is
    ''' restored, and picSub is hidden and the collector disposed unless it is missing or still
    ''' collecting. Any exception shows ViewInkRcogInstallInfo(0).
    ''' </summary>
    Public Sub SetInkRecog(ByVal b As Boolean)
        Try
            If b = True Then
                m_bInkRec = True
                m_nModeOld = m_nMode
                m_nSubModeOld = m_nSubMode
                Call SetModeChange(11, 11)
                Call SetColor()
                ' In VB "/" yields a Double that is rounded to even on conversion to Integer, so a
                ' width of 801 gives 400.5 and then 400.
                m_ptMouseDown = New Point(picMain.Width / 2, INCRE_SIZE_H)
                m_ptMouseUp = m_ptMouseDown

                Using grShot As Graphics = picMain.CreateGraphics
                    m_BmpLensAll = BoardSave.MakeScreenShot(picSub.Width, picSub.Height, grShot, 9999)
                End Using

                picSub.BackgroundImage = m_BmpLensAll
                picSub.BackgroundImageLayout = ImageLayout.Stretch

                picSub.Visible = True
                myRecognizers = New Microsoft.Ink.Recognizers()
                myInkSub = New Microsoft.Ink.InkCollector(Me.picSub.Handle)
                myInkSub.Enabled = True

                myInkSub.DefaultDrawingAttributes.PenTip = Microsoft.Ink.PenTip.Ball
                myInkSub.DefaultDrawingAttributes.IgnorePressure = True
                myInkSub.DefaultDrawingAttributes.RasterOperation = Microsoft.Ink.RasterOperation.CopyPen
                myInkSub.DefaultDrawingAttributes.AntiAliased = True
                myInkSub.DefaultDrawingAttributes.FitToCurve = False
                myInkSub.DefaultDrawingAttributes.Color = Me.m_PenColor
                myInkSub.DefaultDrawingAttributes.Width = 100
                myInkSub.DefaultDrawingAttributes.Height = 100
                myInkSub.DefaultDrawingAttributes.Transparency = 0
                picSub.Focus()

                ' Only the 700 ms interval is set here; the timer is not enabled in this method.
                tmrRecog.Interval = 700
            Else
                m_bInkRec = False
                Call SetModeChange(m_nModeOld, m_nSubModeOld)
                Call SetColor()
                If myInkSub Is Nothing Then Exit Sub
                ' While ink is being collected the method returns, leaving the timer, picSub and
                ' the collector as they are, although the mode has already been restored.
                If myInkSub.CollectingInk = True Then Exit Sub
                tmrRecog.Enabled = False
                picSub.Visible = False
                myInkSub.Dispose()
            End If
        Catch ex As Exception
            ViewInkRcogInstallInfo(0)
        End Try
    End Sub

    ''' <summary>
    ''' Overlay pen mode 1 uses an opaque, pressure-free ball tip with InkOnly collection and no
    ''' automatic redraw. After the mode change it returns early if the overlay is missing or
    ''' collecting.
    ''' </summary>
    Public Sub SetInkPen(ByVal bSetBtnImage As Boolean)
        Call SetModeChange(1, 1, bSetBtnImage)
        If myInk Is Nothing Then Exit Sub
        If myInk.CollectingInk = True Then Exit Sub
        myInk.Enabled = True
        myInk.EditingMode = Microsoft.Ink.InkOverlayEditingMode.Ink
        myInk.DefaultDrawingAttributes.PenTip = Microsoft.Ink.PenTip.Ball
        myInk.DefaultDrawingAttributes.IgnorePressure = True
        myInk.DefaultDrawingAttributes.RasterOperation = Microsoft.Ink.RasterOperation.CopyPen
        myInk.DefaultDrawingAttributes.Transparency = 0
        myInk.DefaultDrawingAttributes.AntiAliased = True
        myInk.DefaultDrawingAttributes.FitToCurve = False
        myInk.CollectionMode = Microsoft.Ink.CollectionMode.InkOnly
        myInk.AutoRedraw = False
        If g_Hovering = False Then
            Call SetNullCursor(True)
        Else
            myInk.Cursor = Nothing
        End If
        Call SetColor()
        Call SetThick()
    End Sub

    ''' <summary>
    ''' Any open rich-text box is committed before the shape mode applies. A transparent fill uses
    ''' alpha 178.5, which is 70% of 255.
    ''' </summary>
    Public Sub SetShape(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal bFill As Boolean, ByVal bTransparent As Boolean)
        Call SetModeChange(nMode, nSubMode)
        If RTB IsNot Nothing Then Call RTB_LostFocus(True)
        G_FIGFILLYN = bFill
        G_ALPHAVAL = If(bTransparent = True, 178.5, 255)
        frmMDI.Setcolor(m_FigColor)
    End Sub

    Public Sub SetHPen()
        SetHPen(False)
    End Sub

    ''' <summary>
    ''' Highlighter counterpart of SetNEWPen using mode 91; here thickness is applied before colour.
    ''' </summary>
    Public Sub SetNewHPen(ByVal bSetBtnImage As Boolean)
        Call SetModeChange(91, 91, bSetBtnImage)

        Call SetInkMode(False)
        If g_Hovering = False Then
            Call SetNullCursor(True)
        Else
            myInk.Cursor = Nothing
        End If
        Call SetThick()
        Call SetColor()
        SetConfigPen()
    End Sub


    Public Sub SetHPen(ByVal bSetBtnImage As Boolean)
        SetNewHPen(bSetBtnImage)
    End Sub

    ''' <summary>
    ''' Overlay highlighter mode 2 uses a rectangle tip with MaskPen, which ANDs ink with the
    ''' background, plus partial transparency (120).
    ''' </summary>
    Public Sub SetInkHPen(ByVal bSetBtnImage As Boolean)
        Call SetModeChange(2, 2, bSetBtnImage)
        If myInk.CollectingInk = True Then Exit Sub
        myInk.Enabled = True
        myInk.AutoRedraw = False
        myInk.EditingMode = Microsoft.Ink.InkOverlayEditingMode.Ink
        myInk.DefaultDrawingAttributes.PenTip = Microsoft.Ink.PenTip.Rectangle
        myInk.DefaultDrawingAttributes.IgnorePressure = True
        myInk.DefaultDrawingAttributes.RasterOperation = Microsoft.Ink.RasterOperation.MaskPen
        myInk.DefaultDrawingAttributes.Transparency = 120
        myInk.DefaultDrawingAttributes.AntiAliased = True
        myInk.DefaultDrawingAttributes.FitToCurve = False
        myInk.CollectionMode = Microsoft.Ink.CollectionMode.InkOnly
        If g_Hovering = False Then
            Call SetNullCursor(True)
        Else
            myInk.Cursor = Nothing
        End If
        Call SetThick()
        Call SetColor()
    End Sub

    Public Sub SetBPen()
        SetNewBPen(False)
    End Sub

    ''' <summary>
    ''' Asks for the CPU model and uses mode 90 instead of 92 when the vendor string, lowercased,
    ''' contains "atom". Any exception is swallowed, so a failure part-way leaves the steps already
    ''' done in place.
    ''' </summary>
    Public Sub SetNewBPen(ByVal bSetBtnImage As Boolean)
        Try
            Dim vendor, processor, identifi, mhz As String
            vendor = "" : processor = "" : identifi = "" : mhz = ""


            If TalreLor.CUtil.GetCpuModel(vendor, processor, identifi, mhz) Then
                ConsoleWriteLine("Vendor={0}", vendor)
                ConsoleWriteLine("Processor={0}", processor)
                ConsoleWriteLine("Identifi={0}", identifi)
                ConsoleWriteLine("Mhz={0}", mhz)
            End If

            If vendor.ToLower.Contains("atom") Then
                Call SetModeChange(90, 90, bSetBtnImage)
            Else
                Call SetModeChange(92, 92, bSetBtnImage)
            End If

            Call SetInkMode(False)
            If g_Hovering = False Then
                Call SetNullCursor(True)
            Else
                myInk.Cursor = Nothing
            End If
            Call SetThick()
            Call SetColor()
            SetConfigPen()
        Catch ex As Exception

        End Try

    End Sub

    Public Sub SetBPen(ByVal bSetBtnImage As Boolean)
        SetNewBPen(bSetBtnImage)
    End Sub

    ''' <summary>
    ''' Overlay brush mode 3 is the only overlay pen here that honours pen pressure.
    ''' </summary>
    Public Sub SetInkBPen(ByVal bSetBtnImage As Boolean)
        Call SetModeChange(3, 3, bSetBtnImage)
        If myInk.CollectingInk = True Then Exit Sub
        myInk.Enabled = True

        myInk.EditingMode = Microsoft.Ink.InkOverlayEditingMode.Ink
        myInk.AutoRedraw = False
        myInk.DefaultDrawingAttributes.PenTip = Microsoft.Ink.PenTip.Ball
        myInk.DefaultDrawingAttributes.IgnorePressure = False
        myInk.DefaultDrawingAttributes.RasterOperation = Microsoft.Ink.RasterOperation.CopyPen
        myInk.DefaultDrawingAttributes.Transparency = 0
        myInk.DefaultDrawingAttributes.AntiAliased = True
        myInk.DefaultDrawingAttributes.FitToCurve = False
        myInk.CollectionMode = Microsoft.Ink.CollectionMode.InkOnly
        If g_Hovering = False Then
            Call SetNullCursor(True)
        Else
            myInk.Cursor = Nothing
        End If
        Call SetThick()
        Call SetColor()
    End Sub

    ''' <summary>
    ''' Stores the new thickness in the field for the current mode. Overlay modes 1–3 also push it
    ''' to myInk, and modes 90–92 go through SetConfigPen. In mode 71 every selected figure is
    ''' changed, sent to peers when streaming, redrawn and snapshotted. Nothing happens while ink is
    ''' being collected.
    ''' </summary>
    Public Sub SetThick(ByVal nThick As Integer)
        If myInk.CollectingInk = True Then Exit Sub
        Select Case m_nMode
            Case 1 : m_PenThick = nThick
                myInk.DefaultDrawingAttributes.Width = nThick
                myInk.DefaultDrawingAttributes.Height = nThick
            Case 2 : m_HPenThick = nThick
                myInk.DefaultDrawingAttributes.Width = nThick
                myInk.DefaultDrawingAttributes.Height = nThick
            Case 3 : m_BPenThick = nThick
                myInk.DefaultDrawingAttributes.Width = nThick
                myInk.DefaultDrawingAttributes.Height = nThick
            Case 5, 4, 6, 7, 24 : m_FigThick = nThick
            Case 90 : m_PenThick = nThick
                SetConfigPen()
            Case 92 : m_BPenThick = nThick
                SetConfigPen()
            Case 91 : m_HPenThick = nThick
                SetConfigPen()
            Case 71
                Dim fig As CFigure
                For Each fig In m_SelFig
                    fig.m_nThick = nThick
                Next
                If Module_Network.m_bStreamConnect Then
                    If frmMDI.ClientState = CState.SteamNetwork Then
                        ' Edit record carrying the new thickness, sent with the current selection
                        ' to the stream.
                        Dim edit As New PNFOBJ_Edit(nThick, 2, 1, 1, 0, Color.FromArgb(0, 0, 0, 0), 1, 0, Point.Empty, 0)
                        Call frmMDI.SendEditFigure(edit, Me.m_SelFig)
                    End If
                End If
                ReDrawBitmap()
                picMain.Invalidate()
                picEditLayer.Invalidate()
                SnapShot(True)
        End Select
    End Sub

    ''' <summary>
    ''' Reapplies the stored thickness to the overlay for modes 1 and 2, while mode 3 always uses
    ''' 600 rather than m_BPenThick. SetConfigPen then runs for every mode, but only when ink is not
    ''' being collected.
    ''' </summary>
    Public Sub SetThick()
        If myInk.CollectingInk = True Then Exit Sub

        If m_nMode = 1 Then
            myInk.DefaultDrawingAttributes.Width = m_PenThick
            myInk.DefaultDrawingAttributes.Height = m_PenThick
        ElseIf m_nMode = 2 Then
            myInk.DefaultDrawingAttributes.Width = m_HPenThick
            myInk.DefaultDrawingAttributes.Height = m_HPenThick
        ElseIf m_nMode = 3 Then
            myInk.DefaultDrawingAttributes.Width = 600
            myInk.DefaultDrawingAttributes.Height = 600
        End If
        SetConfigPen()
    End Sub


End Class
