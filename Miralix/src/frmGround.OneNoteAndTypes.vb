' Pushes one worksheet of a book to OneNote as a PNG image, or only replaces its page title. The
' rest of the file holds small form event handlers, nested types and delegates. SendToOneNote uses
' the board already open in BoardSave when the book id matches; otherwise it loads the book from
' the file recorded in SQLite. It then finds the worksheet, renders its drawings to a bitmap, may
' crop it, saves it to the push directory and hands the file to OnenoteAPI. Whether it uploads a
' new page or replaces one depends on the page id SQLite holds for the worksheet, user and
' notebook, and progress is reported through UpdateFileCount against a maximum of 6.
Option Explicit On

Imports Microsoft.StylusInput
Imports AdvImageProc
Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite
Imports System.IO
Imports Miralix.Equilfile
Imports TalreLor
Imports System.Linq
Imports BizCom

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements IStylusAsyncPlugin

    ''' <summary>
    ''' Returns -1 when a book that is not current has no file row, 0 when anything needed is
    ''' missing or the page is skipped, and otherwise whatever OnenoteAPI returns. A sendFlag of 2
    ''' only replaces the page title; any other value pushes an image. When the book is not the
    ''' current one, bookType 1 returns 0 without loading anything.
    ''' </summary>
    Private Function SendToOneNote(ByVal bookId As String, ByVal workSheetId As String, ByVal sendFlag As Integer, ByVal bookType As Integer) As Integer
        Dim board As CRedo = Nothing
        Dim nHeight As Integer
        Dim nWidth As Integer
        Dim nRet As Integer = 0
        Dim drawings As CDrawings
        Dim onePageId As String
        Dim nIndex As Integer
        Dim ws As CWorkSheet
        Dim dtFile As DataTable
        Dim sFilePath As String
        Dim dataModel As DataModel_MintNote
        Dim jsonObj As Object
        Dim sInfoPath As String
        Dim sTitle As String
        Dim sToken As String
        Dim bmp As Bitmap
        Dim boundRect As RectangleF
        Dim sPushFile As String
        Dim imgSize As Size
        Dim ratio As Single
        Dim cropBmp As Bitmap

        ConsoleWriteLine("Onenote Send Start bookId={0} worksheetid={1}", bookId, workSheetId)
        ' bookId must be a numeric string, because CDbl throws on anything else. A match reuses
        ' the open board instead of loading the book from disk.
        If BoardSave.bookId = CDbl(bookId) Then
            board = BoardSave
            ConsoleWriteLine("this is current book {0}", bookId)
        Else
            ConsoleWriteLine("this is not current book. another loading Start")
            Select Case bookType
                Case 1
                    Return 0
                Case 0
                    dtFile = SqliteHelper.SelectFileTableToBookID(bookId)
                    If Not dtFile Is Nothing AndAlso dtFile.Rows.Count > 0 Then
                        ' Only the first row of the file table is used, and its FilePath is
                        ' appended to the default data path.
                        sFilePath = CStr(CBizCom.DEFAULT_PATH + "" + dtFile.Rows(0)("FilePath"))
                        ConsoleWriteLine("file path to load = {0}", sFilePath)
                        If File.Exists(sFilePath) Then
                            sInfoPath = String.Empty
                            If SetInfo(sFilePath, sInfoPath, False) Is Nothing Then
                                Return 0
                            End If
                            ' The info path that SetInfo leaves ends in info.lol; swapping the
                            ' name gives the book.lol JSON file that DataModel_MintNote is built
                            ' from.
                            sInfoPath = sInfoPath.Replace("info.lol", "book.lol")
                            jsonObj = Module_File.GetJsonFromFile(sInfoPath)
                            If jsonObj Is Nothing Then
                                Return 0
                            End If
                            ConsoleWriteLine("book info path = {0}", sInfoPath)
                            dataModel = New DataModel_MintNote(Me, CType(jsonObj, Dictionary(Of String, Object)), sInfoPath)
                            dataModel.m_FileOrgPath = sFilePath
                            board = dataModel.GetBoard()
                        Else
                            Return 0
                        End If
                    Else
                        ConsoleWriteLine("Not Exists File List {0}", bookId)
                        Return -1
                    End If
            End Select
        End If

        ' The index is zero-based, so nIndex + 1 is the page number used in the title and in every
        ' OnenoteAPI call.
        nIndex = board.GetWorkSheetWithID(workSheetId)
        If nIndex < 0 Then
            ConsoleWriteLine("{0} worksheet not found!!!!!1", workSheetId)
            Return 0
        End If
        ProcessMaximumValue(6)
        ' Builds "label:book  label:page" from two PSMGetString texts; for a book named Math at
        ' index 2, the book and page parts are Math and 3.
        sTitle = String.Format("{2}:{0}  {3}:{1}", board.bookName, nIndex + 1, CBizCom.PSMGetString(1273), CBizCom.PSMGetString(1272))
        UpdateBookName(sTitle)
        ws = board.GetWorkSheet(workSheetId)
        drawings = ws.GetCurrentDrawings()
        If ws Is Nothing Then
            ConsoleWriteLine("{0} worksheet not found!!!!!1", workSheetId)
            Return 0
        End If
        ConsoleWriteLine("Get worksheet id ={0} figure count={1}", workSheetId, ws.GetCurrentDrawings().FigBuf.Count)
        ' An empty page id means no page is recorded for this worksheet, user and notebook, so the
        ' image is later uploaded as a new page instead of replacing one.
        onePageId = SqliteHelper.SelectOneNoteTargetPageId(CStr(ws.workSheetId), g_OneNoteUsrID, g_OneNoteNotebookId)
        UpdateFileCount(6, 1)
        ConsoleWriteLine("Call Params usrId={0} onePageId={1}", g_OneNoteUsrID, onePageId)
        ' The title-only path needs the stored auth token and never renders an image, so progress
        ' goes from step 1 straight to 0.
        If sendFlag = 2 Then
            sToken = SqliteHelper.SelectOneNoteTableByauthtoken()
            nRet = OnenoteAPI.ReplaceTitle(nIndex + 1, ws, sToken, onePageId)
        Else
            ' A worksheet with no recorded page and no figures is skipped with 0 when its m_ImgTag
            ' is no_1.png or no_01.png, and nothing is uploaded.
            If String.IsNullOrEmpty(onePageId) AndAlso drawings.FigBuf.Count <= 0 Then
                If drawings.m_ImgTag.Equals("no_1.png") Or drawings.m_ImgTag.Equals("no_01.png") Then
                    ConsoleWriteLine("Igore no figure to draw")
                    Return 0
                End If
            End If
            ' nWidth and nHeight are filled from m_MainOrgSize and fix the size of the screenshot.
            GetExportImageSize(nWidth, nHeight, m_MainOrgSize)
            UpdateFileCount(6, 2)
            imgSize = New Size(nWidth, nHeight)
            ConsoleWriteLine("Make Push Image w:{0} h:{1}", nWidth, nHeight)
            ' m_bSaveImgThick is switched on for every figure only around MakeScreenShot and
            ' switched off right after, so the flag does not stay set on the figures.
            For Each fig As CFigure In drawings.FigBuf
                fig.m_bSaveImgThick = True
            Next
            bmp = drawings.MakeScreenShot(imgSize.Width, imgSize.Height, m_GrMain)
            For Each fig As CFigure In drawings.FigBuf
                fig.m_bSaveImgThick = False
            Next
            UpdateFileCount(6, 3)
            boundRect = drawings.GetBounds(imgSize, False)
            ConsoleWriteLine("BoundRect =  x:{0} y:{1} w:{2} h:{3}", boundRect.X, boundRect.Y, boundRect.Width, boundRect.Height)
            ' No crop happens when the content plus 20 pixels exceeds the image on either axis, or
            ' when the tag is neither no_1.png nor no_01.png. Only a drawing that fits and carries
            ' one of those two tags is cropped.
            If boundRect.Width + 20 > imgSize.Width Or boundRect.Height + 20 > imgSize.Height Then
                boundRect = RectangleF.Empty
            ElseIf Not drawings.m_ImgTag.Equals("no_1.png") And Not drawings.m_ImgTag.Equals("no_01.png") Then
                boundRect = RectangleF.Empty
            Else
                ' A zero width or height leaves the bounds as returned. When both sides are under
                ' 100, the larger side becomes 100, the other keeps the aspect ratio, and the
                ' top-left corner stays put. For example, 50 x 25 gives a ratio of 0.5 and becomes
                ' 100 x 50, while 20 x 40 gives a ratio of 2 and becomes 50 x 100.
                If Not (boundRect.Width = 0 Or boundRect.Height = 0) Then
                    If boundRect.Width < 100 And boundRect.Height < 100 Then
                        ratio = boundRect.Height / boundRect.Width
                        If boundRect.Width > boundRect.Height Then
                            boundRect.Width = 100
                            boundRect.Height = 100 * ratio
                        Else
                            boundRect.Height = 100
                            boundRect.Width = CSng(100.0 / ratio)
                        End If
                        ' Inflate adds 20 on every side, so 100 x 50 becomes 140 x 90, with X and
                        ' Y moved back by 20.
                        boundRect.Inflate(20, 20)
                    Else
                        boundRect.Inflate(20, 20)
                    End If
                End If
            End If
            UpdateFileCount(6, 4)
            ' Copies the boundRect area of the screenshot pixel for pixel into a new bitmap of
            ' that size, disposes the full screenshot and keeps the crop in bmp.
            If boundRect <> RectangleF.Empty Then
                ConsoleWriteLine("BoundRect Inflate =  x:{0} y:{1} w:{2} h:{3}", boundRect.X, boundRect.Y, boundRect.Width, boundRect.Height)
                cropBmp = New Bitmap(CInt(boundRect.Width), CInt(boundRect.Height))
                Dim gCrop As Graphics = Graphics.FromImage(cropBmp)
                Dim destRect As Rectangle = New Rectangle(0, 0, CInt(boundRect.Width), CInt(boundRect.Height))
                gCrop.DrawImage(bmp, destRect, boundRect, GraphicsUnit.Pixel)
                bmp.Dispose()
                bmp = cropBmp
            End If
            UpdateFileCount(6, 5)
            ' The file is named bookId_workSheetId.png in the push directory, so a later send of
            ' the same worksheet overwrites it.
            sPushFile = String.Format(CBizCom.GetPushDir() & "\{0}_{1}.png", bookId, workSheetId)
            bmp.Save(Path.GetFullPath(sPushFile), ImageFormat.Png)
            ConsoleWriteLine("Call Onenote with filename {0}", sPushFile)
            ' UploadFIle receives the whole board, while ReplaceFIle receives the stored page id;
            ' both calls pass the pushed file path in two argument positions.
            If onePageId = String.Empty Then
                nRet = OnenoteAPI.UploadFIle(nIndex + 1, board, ws, sPushFile, board.bookName, CStr(ws.workSheetId), sPushFile)
            Else
                nRet = OnenoteAPI.ReplaceFIle(nIndex + 1, ws, sPushFile, board.bookName, CStr(ws.workSheetId), onePageId, sPushFile)
            End If
            UpdateFileCount(6, 6)
        End If
        ' Step 0 ends the progress sequence on both the title-only and image paths.
        UpdateFileCount(6, 0)
        ConsoleWriteLine("Push to Onenote return code = {0}", nRet)
        Return nRet
    End Function

    ''' <summary>
    ''' Keeps the exit-full-screen button pinned 5 pixels from the top and right edges of the form
    ''' on every resize.
    ''' </summary>
    Private Sub frmGround_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.btnExitFullScreen.Top = 5
        Me.btnExitFullScreen.Left = Me.Width - Me.btnExitFullScreen.Width - 5

    End Sub
    Private Sub picMain_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMain.MouseLeave
        picMain.Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub

    Private Sub picMain_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMain.MouseEnter
        ' For each mode: 90 replaces only an arrow cursor, 91 always takes the pen cursor, and 92
        ' uses the full pen width when g_BrushShape is 103 and 40 percent of it otherwise, so
        ' width 10 gives 4. Mode 12 passes the current sub-mode to SetEraser, 9 shows a text beam,
        ' and every other mode shows an arrow.
        Select Case m_nMode
            Case 90
                If picMain.Cursor = System.Windows.Forms.Cursors.Arrow Then
                    SetCursorFromPen(m_DrawPen.Width, m_DrawPen.Color)
                End If

            Case 91
                SetCursorFromPen(m_DrawPen.Width, m_DrawPen.Color)
            Case 92
                If g_BrushShape = 103 Then
                    SetCursorFromPen(m_DrawPen.Width, m_DrawPen.Color)
                Else
                    SetCursorFromPen(m_DrawPen.Width * 0.4, m_DrawPen.Color)
                End If

            Case 12
                SetEraser(m_nSubMode, False)
            Case 9
                picMain.Cursor = System.Windows.Forms.Cursors.IBeam
            Case Else
                picMain.Cursor = System.Windows.Forms.Cursors.Arrow
        End Select
    End Sub

    Private Sub btnExitFullScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExitFullScreen.Click
        ' Acts only while the menu strip's full-screen flag is set: it clears the flag, unchecks
        ' the menu item, then asks the MDI parent to leave full screen.
        If Me.frmMDI.MainMenuStripControl1.bExpandFullScreen Then
            Me.frmMDI.MainMenuStripControl1.bExpandFullScreen = False
            Me.frmMDI.MainMenuStripControl1.ViewFullScreen.IsChecked = False
            Me.frmMDI.ViewFullScreen(False)
        End If
    End Sub

    ''' <summary>
    ''' Carries the same four values that SendToOneNote takes, plus an errCode field.
    ''' </summary>
    Public Class OneNoteSendCls
        Public bookType As Integer
        Public workSheetId As String
        Public bookId As String
        Public sendFlag As Integer
        Public errCode As Integer
    End Class

#Region "Edit by SelectTool Capturing"
    ''' <summary>
    ''' Runs only while a stream is connected and ClientState is STATE_ON_ROOM_CONNECTION. It records the group's
    ''' rectangle and angle when a group exists, otherwise those of the first selected figure. With
    ''' nothing selected it records an empty rectangle and angle 0.
    ''' </summary>
    Public Sub SetEditOriginFigures()
        Dim sf As CFigure
        If Module_Network.m_bStreamConnect Then
            If Me.frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
                If m_SelFig.Count = 0 Then
                    EditOriginalFiguresRect = New RectangleF
                    EditOriginalFiguresAngel = 0
                Else
                    If IsExistGroup() Then
                        ' A group's rectangle comes from its inner figure and its angle from
                        ' m_dAngle, while a single figure supplies m_dFigAngle.
                        EditOriginalFiguresRect = m_GroupFig.m_Fig.m_Rect
                        EditOriginalFiguresAngel = m_GroupFig.m_dAngle
                    Else
                        sf = m_SelFig.Item(0)
                        EditOriginalFiguresRect = sf.m_Rect
                        EditOriginalFiguresAngel = sf.m_dFigAngle
                    End If
                End If
                ConsoleWriteLine("picMainDoMouseDown Reset EditOriginalFiguresAngel={0} EditOriginalFiguresRect={1}", EditOriginalFiguresAngel, EditOriginalFiguresRect)
            End If
        End If
    End Sub
#End Region

    Private Sub picSub_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picSub.Paint
        Dim gBitmap As Graphics
        Dim f As CFigure
        ' Only modes 4, 5, 6 and 9 paint anything here; in every other mode picSub is left as it
        ' is.
        Select Case m_nMode
            Case 4, 5, 6
                If m_ShapeFig Is Nothing = False Then
                    gBitmap = e.Graphics
                    gBitmap.SmoothingMode = SmoothingMode.AntiAlias

                    m_ShapeFig.DrawFigure(e.Graphics)

                End If
            Case 9
                gBitmap = e.Graphics
                If Me.RTBfg Is Nothing = False Then
                    f = Me.RTBfg
                    ' Text drawing is switched off on RTBfg before it is drawn and is not switched
                    ' back on here; ReSizeFigure then runs after every paint in this mode.
                    f.m_bDrawText = False
                    f.DrawFigure(gBitmap, Me.m_GroupFig.IsExistGroup(), Me, Me.picSub, False, False, True, True)
                    f.ReSizeFigure()

                End If

        End Select
    End Sub


    Private Sub popMenu_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles popMenu.Closed
        ' Both layers are invalidated so that whatever the menu covered gets repainted.
        picEditLayer.Invalidate()
        picMain.Invalidate()
    End Sub

    Public Delegate Sub ChangeCaliMenu_delegate(ByVal nObvanorModelCode As Integer, ByVal nStationPosition As Integer)
    Public Delegate Sub DelegateAddnote(ByVal _AddNote As Integer, ByVal bInsert As Boolean)
    Public Delegate Sub DelegateReadQ(ByVal msg As Integer)
    Public Delegate Function DelegateSetPage(ByVal retVal As Integer, ByVal bRecv As Boolean) As Boolean
    Public Delegate Sub DoProcess_Delegate(ByVal figArray As List(Of FigureMDI))

    Public Structure DownloadFileInfo
        Public curWorkSheetID As Long
        Public url As String
        Public sFilePath As String
    End Structure

    Public Structure EraseCutItem
        Public type As Integer
        Public orgIndex As Integer
        Public addIndex As Integer
        Public chgIndex As Integer
        Public delIndex As Integer
        Public orgFigure As CFigure
        Public chgFigure As CFigure
        Public delFigure As CFigure
        Public addFigure As CFigure
    End Structure

    Public Structure EraseObj
        Public Tp1 As PointF
        Public Tp2 As PointF
        Public nMinIdx As Integer
        Public nMaxIdx As Integer
        Public bIn As Boolean
        Public bSeperate As Boolean
    End Structure

    Public Delegate Sub OpenFileToBroadcast_Delegate(ByVal sFilePath As String, ByVal bChange As Boolean, ByVal sUsrId As String)
    Public Delegate Sub ShowDIListEventHandler()
    Public Delegate Sub penSleep_Delegate(ByVal bSleep As Boolean)
End Class
