' Part of the main drawing form. It runs a background thread that polls a native message queue and
' hands each record to the UI thread, and it handles events from the ink overlay. Selection moves
' and resizes set a busy flag while they run, then repaint and take a snapshot when done.
' Collected strokes are removed from the ink, except that in mode 24 a nearly straight stroke
' becomes a line figure. Two helpers compute a stroke's bounding box and decide when selected
' figures go into group mode.
Imports TalreLor.CConst
Imports System.Threading
Imports System.math
Imports System.Runtime.InteropServices
Imports Twitterizer
Imports Evernote.EDAM.Type
Imports Microsoft.Ink


Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements Microsoft.StylusInput.IStylusAsyncPlugin

    Private Shared redrawMutex As New Threading.Mutex

    Public WithEvents RTB As TransparentRichTextBox

    ''' <summary>
    ''' Only starts a thread if none exists. The stop flag is reset before the thread starts so the
    ''' loop does not exit at once. Always returns 0.
    ''' </summary>
    Public Function ThreadReadQStart()
        If (m_ReadQThread Is Nothing) Then
            m_ReadQThreadStop = False
            CallDelegateReadQ = AddressOf ReadQMessage
            m_ReadQThread = New Thread(AddressOf ThreadReadQRun)
            m_ReadQThread.Priority = ThreadPriority.Highest
            m_ReadQThread.Start()
            m_ReadQThreadPause = False
            ConsoleWriteLine("ThreadReadQStart ===================================")
        End If
        Return 0
    End Function

    Private Function ThreadReadQRun() As Integer
        Dim libp As IntPtr
        Try
            ' Runs until ThreadReadQStop sets the stop flag. While paused it only sleeps for 100
            ' ms and does not read the queue.
            While (1)
                If m_ReadQThreadStop = True Then
                    Exit While
                End If

                If m_ReadQThreadPause = True Then
                    Thread.Sleep(100)
                Else
                    Try
                        libp = ReadQReturnVal()

                        ' A zero pointer means nothing is queued, so this pass does nothing.
                        If (libp.Equals(IntPtr.Zero)) Then
                        Else
                            ' Copies the native record into a managed structure of the same type
                            ' as the current m_ReadQRec.
                            m_ReadQRec = Marshal.PtrToStructure(libp, m_ReadQRec.GetType)
                            m_pRec = m_ReadQRec.rec
                            ' Invoke blocks until the UI thread has handled the message, so
                            ' RemoveQ runs only after the entry has been processed.
                            Invoke(CallDelegateReadQ, m_ReadQRec.msg)
                            RemoveQ()
                        End If
                    Catch ex As Exception
                        ' An exception here is logged and the loop keeps polling.
                        ConsoleWriteLine("ThreadReadQRun While = " + ex.Message)
                    End Try
                    Thread.Sleep(10)
                End If
            End While
        Catch ex As Exception
            ConsoleWriteLine("ThreadReadQRun = " + ex.Message)
        End Try
    End Function
    Public Function ThreadReadQStop()
        If (m_ReadQThread Is Nothing = False) Then
            m_ReadQThreadStop = True
            ' Waits at most one second. The reference is cleared even if the thread is still
            ' running, so a later start creates a new thread.
            m_ReadQThread.Join(1000)
            ConsoleWriteLine("ThreadReadQStop ===================================")
            m_ReadQThread = Nothing
        End If
        Return 0
    End Function
    Public Sub SetOwnerHandle(hWnd As Form)
        frmMDI = hWnd
        frmMainMenu = frmMDI.MainMenuStripControl1
    End Sub
    Private Sub myInk_EditMoving(sender As Object, e As InkOverlaySelectionMovingEventArgs)
        ' Stays true from the first moving event until EditMoved clears it.
        m_bInkWorking = True
    End Sub

    Private Sub myInk_EditMoved(sender As Object, e As InkOverlaySelectionMovedEventArgs)
        m_bInkWorking = False
        picMain.Refresh()
        SnapShot(True)
    End Sub

    Private Sub myInk_EditResizing(sender As Object, e As InkOverlaySelectionResizingEventArgs)
        m_bInkWorking = True
    End Sub

    Private Sub myInk_EditResized(sender As Object, e As InkOverlaySelectionResizedEventArgs)
        m_bInkWorking = False
        picMain.Refresh()
        SnapShot(True)
    End Sub

    Private Sub myInk_Stroke(sender As Object, e As InkCollectorStrokeEventArgs)
        Dim stk As Stroke
        stk = e.Stroke
        ' Every finished stroke is deleted at once, so the ink layer keeps no strokes from this
        ' event.
        myInk.Ink.DeleteStroke(stk)
        picMain.Invalidate()
    End Sub
    Private Sub myInk_SelectionChanged(sender As Object, e As System.EventArgs)
        SetFigUnSelect()
    End Sub

    Private Sub myInk_MouseUp(sender As Object, e As CancelMouseEventArgs)
        If m_nMode = 24 Then
            Dim stk As Stroke
            Dim ePts, sPt As Point
            Dim dLen, dDist As Double

            ' Takes the newest stroke and converts its endpoints from ink space to bitmap pixels,
            ' then checks how straight it is.
            stk = myInk.Ink.Strokes(myInk.Ink.Strokes.Count - 1)
            sPt = stk.GetPoint(0)
            ePts = stk.GetPoint(stk.GetPoints.Length - 1)
            myInk.Renderer.InkSpaceToPixel(m_GrBmp, sPt)
            myInk.Renderer.InkSpaceToPixel(m_GrBmp, ePts)
            dLen = TalreLor.CUtil.GetLenBetPoints(sPt, ePts)
            Dim pt As Point
            For Each pt In stk.GetPoints()
                myInk.Renderer.InkSpaceToPixel(m_GrBmp, pt)
                dDist = TalreLor.CUtil.GetDistLineToPt(sPt, ePts, pt)
                ' Any point too far from the chord rejects the stroke. For a 200 px chord, a point
                ' more than 20 px off it leaves the stroke as it is.
                If dDist / dLen > 0.1 Then
                    Exit Sub
                End If
            Next
            myInk.Ink.DeleteStroke(stk)
            ' A straight stroke is replaced by a figure built from its two endpoints, and that
            ' figure is kept as the last one.
            m_FigLast = SetFigureList(4, 33, sPt, ePts, True, False)
            SnapShot(True)
            m_nClearGestureCnt = 0
        End If
    End Sub
    Private Sub myInk_MouseDown(sender As Object, e As CancelMouseEventArgs)
    End Sub

    Private Sub myInk_MouseMove(sender As Object, e As CancelMouseEventArgs)
        If m_bMenuOpen = True Then
            Exit Sub
        End If
    End Sub

    Private Sub myInk_StrokesDeleting(sender As Object, e As InkOverlayStrokesDeletingEventArgs)
        ' Runs before the strokes are removed, so the snapshot holds the state before deletion.
        SnapShot(True)
    End Sub

    Public Sub SetMXPtFromStrok(stk As Stroke, ByRef minPt As Point, ByRef maxPt As Point)
        Dim ptf As PointF
        Dim minX, minY As Double
        Dim maxX, maxY As Double
        ' Starts with sentinels, which assumes coordinates between 0 and 999999. An empty stroke
        ' leaves min at 999999 and max at 0.
        minX = 999999
        maxX = 0
        minY = 999999
        maxY = 0
        For Each ptf In stk.GetPoints
            If minX > ptf.X Then
                minX = ptf.X
            End If
            If maxX < ptf.X Then
                maxX = ptf.X
            End If
            If minY > ptf.Y Then
                minY = ptf.Y
            End If
            If maxY < ptf.Y Then
                maxY = ptf.Y
            End If
        Next
        minPt.X = minX
        minPt.Y = minY
        maxPt.X = maxX
        maxPt.Y = maxY
    End Sub
    Public Sub SetFigSelectGroup()
        ' Two or more selected figures always activate the group. A single figure of mode 4, 5 or
        ' 6 does so only when it is rotated, and any other single figure always does. With none
        ' selected, nothing happens.
        If m_SelFig.Count > 1 Then
            m_GroupFig.Activate(m_SelFig, picMain.Size)
        ElseIf m_SelFig.Count = 1 Then
            Dim fig As CFigure
            fig = m_SelFig(0)
            Select Case fig.m_nMode
                Case 4, 5, 6
                    If fig.m_dFigAngle <> 0 Then
                        m_GroupFig.Activate(m_SelFig, picMain.Size)
                    End If
                Case Else
                    m_GroupFig.Activate(m_SelFig, picMain.Size)
            End Select
        End If
    End Sub

End Class
