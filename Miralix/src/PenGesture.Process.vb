''' <summary>
''' The action part of PenGesture: runs the GestureProcess action that the registry maps to the
''' pen gesture.
''' </summary>
Partial Public Class PenGesture

    ''' <summary>
    ''' Runs the gesture action that nProcess selects, calling frmGr or opening a new window. A
    ''' value that matches no case only sets and clears m_bGestureExe.
    ''' </summary>
    Public Sub PenGestureProcess(ByVal nProcess As Integer)
        ' m_bGestureExe is True while the chosen action runs.
        m_bGestureExe = True
        Select Case nProcess
            Case GestureProcess.PAGE_DELETE
                frmGr.DeleteCurScreen()
            Case GestureProcess.PAGE_ADD
                frmGr.AddCurScreen()
            Case GestureProcess.TEXT_MODE
                frmGr.SetModeChange(TEXTEDIT, TEXTEDIT)
            Case GestureProcess.PEN_MODE
                frmGr.SetPen(True)
            Case GestureProcess.ERASER_MODE
                frmGr.SetEraser(frmGr.m_nEraserModeSave, True)
            Case GestureProcess.ALLERASER_MODE
                frmGr.AllClearObject()
                frmGr.SnapShot(True)
            Case GestureProcess.EDIT_MODE
                frmGr.SetEditFig(True, 96)
            Case GestureProcess.UNDO
                frmGr.SetUndo()
            Case GestureProcess.REDO
                frmGr.SetRedo()
            Case GestureProcess.SEARCH_EXE
                Dim f As New frmSearch()
                ' Show is modeless and returns at once, so m_bGestureExe goes back to False while
                ' the search window is still open.
                f.Show(frmMDI)
            Case GestureProcess.TAG_EXE
                Dim f As New frmTagName()
                ' ShowDialog blocks until the dialog closes, so m_bGestureExe stays True for the
                ' dialog's whole lifetime. The options dialog below behaves the same way.
                f.ShowDialog(frmMDI)
            Case GestureProcess.SET_BACKGROUND
                frmGr.SetBKImage()
            Case GestureProcess.PREVIEW_PAGE
                frmGr.GetSavedBoardPrev()
            Case GestureProcess.NEXT_PAGE
                frmGr.GetSavedBoardNext()
            Case GestureProcess.OPTION_EXE
                Dim f As New frmOption(frmMDI)
                f.ShowDialog(frmMDI)
        End Select
        m_bGestureExe = False
    End Sub

End Class
