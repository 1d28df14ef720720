' Streams whiteboard activity between this form and a network session. Outgoing pen strokes, pen
' settings, eraser actions, text, shapes, images and page actions each get a PNFMSG_DocHeader from
' MakeDocHeader and go out through socketClient. Incoming stroke points are replayed onto frmGr by
' DrawAction. Images downloaded over HTTP are placed by the shared callbacks at the end. Shared
' state ties the send path together: m_nDrawCount and m_penPt buffer stroke points until a batch
' is sent, and currentFigId is fixed at stroke start. Positions travel scaled by 1000 and are
' divided by 1000 on receipt.
Imports Miralix.CommonUtils, Miralix.DBManager
Imports Miralix.Cls, Miralix.Cls.Pen, Miralix.Cls.Note
Imports Miralix.CurlNetwork, Miralix.DropBox, Miralix.GoogleDrive
Imports Miralix.OneDrive, Miralix.Module_Canvas, Miralix.Module_Network, Miralix.Module_Line
Imports Miralix.Module_Ink
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.Collections.ArrayList
Imports BizCom.CBizCom
Imports Evernote.Client
Imports EvernoteSDK
Imports Wpf
Imports PenRecognize
Imports System.Web
Imports Spring.Social.OAuth
Imports System.util.Timers
Imports System.data.SQLite
Imports Evernote.EDAM.Type
Imports System.Security.Cryptography
Imports Miralix.Cls.Packet
Imports System.Xml.Serialization
Imports Miralix.DBManager.XMLDescriptor

Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Batch size for outgoing stroke points: SendPenList sends a MOVE packet only when
    ''' m_nDrawCount reaches exactly this value.
    ''' </summary>
    Private Const MAXMOVECOUNT As Integer = 10

    ''' <summary>
    ''' Replays one received stroke packet for the sending user, and reads the point count from the
    ''' header's objCmdSub. Per-user state in m_Net_FirstDown records whether that user's stroke has
    ''' already started. The first point of a stroke goes to DrawActionDown and later points go to
    ''' DrawActionMove or DrawActionUp. The state is written back afterwards, so a stroke split
    ''' across several packets continues rather than restarting.
    ''' </summary>
    Public Function DrawAction(ByVal nUsrType As Integer, ByVal nMode As Integer, ByVal _header As PNFMSG_DocHeader, ByVal fgMDI As FigureMDI) As Rectangle
        ' Created on first use so later code can rely on the dictionary being non-null.
        If m_RecvStroke Is Nothing Then m_RecvStroke = New Dictionary(Of String, CPNFStroke)()

        Dim objDraw As Rectangle
        Dim nDrawCmd As Byte = _header.objCmd
        Dim nObjCount As Integer = Convert.ToInt32(_header.objCmdSub)
        Dim ptMove As PointF = New PointF()
        Dim bDownFlag As Boolean
        Dim nLastIndex As Integer
        Dim objKey As String = _header.GetUserId

        ' A user not yet seen is treated as having no stroke in progress, so their first point
        ' becomes a pen-down.
        If m_Net_FirstDown.ContainsKey(objKey) Then
            bDownFlag = m_Net_FirstDown.Item(objKey)
        Else
            bDownFlag = False
        End If

        Try
            ConsoleWriteLine("Pen Data Reve PEN DRAW nMode={0} nDrawCmd={1} nObjCount={2}",
                             nMode,
                             nDrawCmd,
                             nObjCount)

            Select Case nDrawCmd
                Case PNF_PEN_STROKE_ACTION.PNF_STROKE_MOVE
                    ' Wire coordinates are thousandths: a received X of 12500 is drawn at 12.5.
                    For i As Integer = 0 To nObjCount - 1
                        nLastIndex = fgMDI(i)
                        If (bDownFlag = False) Then
                            bDownFlag = True
                            ptMove = New PointF(fgMDI.GetMovePoint(i).GetPos.X / 1000.0, fgMDI.GetMovePoint(i).GetPos.Y / 1000.0)
                            frmGr.DrawActionDown(nUsrType, _header, ptMove, nLastIndex)
                        Else
                            ptMove = New PointF(fgMDI.GetMovePoint(i).GetPos.X / 1000.0, fgMDI.GetMovePoint(i).GetPos.Y / 1000.0)
                            frmGr.DrawActionMove(nUsrType, _header, ptMove, nLastIndex)
                        End If
                    Next
                Case PNF_PEN_STROKE_ACTION.PNF_STROKE_END
                    ' For END packets the pressure of each point is read and passed on. If no
                    ' stroke was open, the first point only opens one, and the remaining points
                    ' close it through DrawActionUp with their index and the packet count.
                    For i As Integer = 0 To nObjCount - 1
                        Dim penpress As Integer = fgMDI.GetEndPress(i)
                        If (bDownFlag = False) Then
                            bDownFlag = True
                            ptMove = New PointF(fgMDI.GetEndPoint(i).GetPos.X / 1000.0, fgMDI.GetEndPoint(i).GetPos.Y / 1000.0)
                            frmGr.DrawActionDown(nUsrType, _header, ptMove, penpress)

                        Else
                            ptMove = New PointF(fgMDI.GetEndPoint(i).GetPos.X / 1000.0, fgMDI.GetEndPoint(i).GetPos.Y / 1000.0)

                            frmGr.DrawActionUp(nUsrType, _header, ptMove, i, fgMDI.GetHeader.objCmdSub, penpress)
                        End If
                    Next
                    ' Clearing the flag after END makes this user's next packet start a new stroke
                    ' with a pen-down.
                    bDownFlag = False

            End Select

            ' Remove then Add overwrites the user's flag. If an exception occurs before this
            ' point, the stored flag keeps its previous value.
            If m_Net_FirstDown.ContainsKey(objKey) Then
                m_Net_FirstDown.Remove(objKey)
            End If

            m_Net_FirstDown.Add(objKey, bDownFlag)


        Catch ex As Exception
            ConsoleWriteLine("Draw process error - {0}", ex.Message)
        End Try

        ' A snapshot is taken after every END packet, even when drawing threw an exception above.
        If (nDrawCmd = PNF_PEN_STROKE_ACTION.PNF_STROKE_END) Then
            frmGr.SnapShot(True, False, m_bFirst = False, True)
        End If

        Return objDraw

    End Function

    ''' <summary>
    ''' Tells the session which pen the local user selected, and sends only while the stream is
    ''' connected. Colour and thickness come from frmGr's settings for the chosen tool. Thickness is
    ''' cast to Byte, so values above 255 throw.
    ''' </summary>
    Public Sub SendCurPenSelect(ByVal nMode As Integer, ByVal nSubMode As Integer)

        If (m_bStreamConnect) Then

            Dim penInfo As PNFOBJ_PenSelect = New PNFOBJ_PenSelect()
            Select Case (nMode)
                Case PNF_PEN_SELECT.PNF_SELMODE_PEN
                    penInfo.SetLineColor = frmGr.m_PenColor
                    penInfo.SetThick = CByte(frmGr.m_PenThick)
                Case PNF_PEN_SELECT.PNF_SELMODE_HPEN
                    penInfo.SetLineColor = frmGr.m_HPenColor
                    ' Transparency is turned into an 8-bit alpha. For example, Htransparency 0.5
                    ' gives 255*0.5 = 127.5, which CInt rounds to the even value 128.
                    penInfo.SetAlpha = CInt(255 * Htransparency)
                    penInfo.SetThick = CByte(frmGr.m_HPenThick)
                Case PNF_PEN_SELECT.PNF_SELMODE_BLD_PEN
                    penInfo.SetLineColor = frmGr.m_BPenColor
                    penInfo.SetThick = CByte(frmGr.m_BPenThick)
                Case PNF_PEN_SELECT.PNF_SELMODE_FIGURE
                    penInfo.SetLineColor = frmGr.m_FigColor
                    penInfo.SetThick = CByte(frmGr.m_FigThick)
                Case Else
                    ' Modes other than the four pen tools send nothing.
                    Return
            End Select
            socketClient.SendDrawSelect(MakeDocHeader(nMode, nSubMode, PNFOBJ_ActionType.PNF_ACT_PEN_SELECT, 0, penInfo.TotalSize, False), penInfo)

        End If

    End Sub


    ''' <summary>
    ''' Called for each local stroke event. START records the figure id and announces the pen. MOVE
    ''' points build up in m_penPt and are sent in batches. END sends whatever is buffered under
    ''' currentFigId. When m_bStreamUnLock is set, nothing is counted or sent.
    ''' </summary>
    Public Sub SendPenList(ByVal nAction As Byte, ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal tFigId As UInt32, ByVal _penData As PNFOBJ_Pos, ByVal _penPress As Integer)
        If (m_bStreamUnLock) Then
            Return
        End If

        ' The counter also goes up on START, so the first MOVE batch goes out on the ninth MOVE
        ' call (count 1 after START, 10 on the ninth move). After that, batches of ten follow
        ' until END.
        m_nDrawCount += 1

        Dim _header As PNFMSG_DocHeader = New PNFMSG_DocHeader()
        ' Only the brush pen carries real pressure; every other mode sends a fixed pressure of
        ' 100.
        m_penPt.SetPos = New PNFOBJ_Pen(_penData.GetPos, If(nMode = PNF_PEN_SELECT.PNF_SELMODE_BLD_PEN, _penPress, 100))

        Select Case nAction
            Case PNF_PEN_STROKE_ACTION.PNF_STROKE_START
                Me.currentFigId = tFigId
                SendCurPenSelect(nMode, nSubMode)

            Case PNF_PEN_STROKE_ACTION.PNF_STROKE_MOVE '2
                If (m_nDrawCount = MAXMOVECOUNT) Then
                    ' MakeDocHeader is called with bDraw True, so it leaves objSeqment and dtSize
                    ' unset; SendDrawMove fills them in just before sending.
                    MakeDocHeader(nMode, nSubMode, nAction, Me.currentFigId, _penData.TotalSize, True).CopyTo(_header)
                    SendDrawMove(_header, m_penPt, m_penPt.TotalSize, Me.currentFigId)
                End If

            Case PNF_PEN_STROKE_ACTION.PNF_STROKE_END
                MakeDocHeader(nMode, nSubMode, nAction, tFigId, _penData.TotalSize, True).CopyTo(_header)
                SendDrawMove(_header, m_penPt, m_penPt.TotalSize, Me.currentFigId)
        End Select


    End Sub

    ''' <summary>
    ''' Completes a draw header and sends the buffered points. It then empties m_penPt and resets
    ''' m_nDrawCount to zero, which starts the next batch count from scratch.
    ''' </summary>
    Private Sub SendDrawMove(ByVal _header As PNFMSG_DocHeader, ByVal _penData As Object, ByVal nTotalSize As Integer, ByVal nObjId As UInt32)
        _header.objSeqment = nObjId
        _header.dtSize = nTotalSize

        ' A size outside 1..500 is only logged; the packet is still sent.
        If _header.dtSize <= 0 Or _header.dtSize > 500 Then
            ConsoleWriteLine("SetDrawMove dtsize err, dtsize : {0}", _header.dtSize.ToString())
        End If

        SendAllFigure(_header, _penData)
        m_penPt.Clear()
        m_nDrawCount = 0

    End Sub


    ''' <summary>
    ''' Sends a header-only eraser action for one figure. CmdSubType replaces the objCmdSub that
    ''' MakeDocHeader filled from m_nDrawCount.
    ''' </summary>
    Public Sub SendEraserStrokeOne(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal CmdSubType As Byte, ByVal nFigId As UInt32)

        Dim msgHeader As PNFMSG_DocHeader = MakeDocHeader(nMode, nSubMode, PNFOBJ_ActionType.PNF_ACT_ERASER_STROKE, nFigId, 0, False)
        msgHeader.objCmdSub = CmdSubType
        socketClient.SendDocAction(msgHeader)

        If (CmdSubType = PNF_ERASER_ACTION_TYPE.PNF_ERASER_CUT_END) Then
            ConsoleWriteLine("Eraser Cut End")
        End If

    End Sub

    ''' <summary>
    ''' Sends one multi-erase action for all given figure ids. An empty list sends nothing;
    ''' otherwise the header's object id is the first id, and PNFOBJ_Multi carries the full list.
    ''' </summary>
    Public Sub SendEraserStroke(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal nFigId As List(Of UInt32))


        If (nFigId.Count = 0) Then
            Return
        End If

        Dim multiInfo As PNFOBJ_Multi = New PNFOBJ_Multi(nFigId)
        socketClient.SendDocAction(MakeDocHeader(nMode, nSubMode, PNFOBJ_ActionType.PNF_ACT_ERASER_STROKE_MULTI, nFigId.Item(0), multiInfo.TotalSize, False), multiInfo)

        For Each item As UInt32 In nFigId
            ConsoleWriteLine("Send Eraser type : {0}, obj index : {1}", nSubMode, item)
        Next


    End Sub

    ''' <summary>
    ''' General eraser send: the caller supplies the command, subtype, payload size and payload
    ''' object. As in SendEraserStrokeOne, the subtype overrides the draw-count value in objCmdSub.
    ''' </summary>
    Public Sub SendEraseCut(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal CmdType As Byte, ByVal CmdSubType As Byte, ByVal objId As UInt32, ByVal nTotalSize As Integer, ByVal eraseItem As Object)

        Dim msgHeader As PNFMSG_DocHeader = MakeDocHeader(nMode, nSubMode, CmdType, objId, nTotalSize, False)
        msgHeader.objCmdSub = CmdSubType
        socketClient.SendDocAction(msgHeader, eraseItem)

        If (CmdSubType = PNF_ERASER_ACTION_TYPE.PNF_ERASER_CUT_END) Then
            ConsoleWriteLine("Eraser Cut End")
        End If

    End Sub

    ''' <summary>
    ''' Sends a placed text box as a fixed text object, keyed by its m_objId. The payload holds the
    ''' font, colour, text, alignment and bounds.
    ''' </summary>
    Public Sub SendText(ByVal fig As TransparentRichTextBox)

        Dim rect As Rectangle = fig.Bounds
        Dim ptStart As Point
        Dim ptEnd As Point
        ' Bounds are scaled to wire thousandths. For example, Left 40 becomes 40000, and the log
        ' below divides by 1000 to show 40 again.
        ptStart.X = rect.Left * 1000
        ptStart.Y = rect.Top * 1000
        ptEnd.X = rect.Right * 1000
        ptEnd.Y = rect.Bottom * 1000
        Dim msgItem As New PNFOBJ_TextSelect(fig.Font.FontFamily.Name, fig.Font.Size, fig.ForeColor, fig.Text, ptStart, ptEnd, fig.SelectionAlignment)

        Dim msgHeader As New PNFMSG_DocHeader()
        MakeDocHeader(PNF_TEXT_TYPE.PNF_TT_FIXED, PNF_TEXT_TYPE.PNF_TT_FIXED, PNFOBJ_ActionType.PNF_ACT_TEXT_OBJECT, fig.m_objId, msgItem.TotalSize, False).CopyTo(msgHeader)

        SendAllFigure(msgHeader, msgItem)
        ConsoleWriteLine("Send Text - Start.X : {0}, Start.Y : {1}, End.X : {2}, End.Y : {3}", ptStart.X / 1000, ptStart.Y / 1000, ptEnd.X / 1000, ptEnd.Y / 1000)
    End Sub


    ''' <summary>
    ''' Single exit point for document data, so every figure payload goes through
    ''' socketClient.SendDocData.
    ''' </summary>
    Private Sub SendAllFigure(ByVal _header As PNFMSG_DocHeader, ByVal _Base As Object)
        socketClient.SendDocData(_header, _Base)
    End Sub

    ''' <summary>
    ''' Sends a page-level action along with a calibration rectangle. The rectangle comes from a
    ''' given page's sheet, or from the current sheet when pgNum is negative. A page number beyond
    ''' BoardSave's count keeps WORKAREA_RECT_CURRENT. MakeDocHeader receives pgNum, and there -1 is
    ''' replaced by the current offset.
    ''' </summary>
    Public Sub SendAction(ByVal _type As Integer, ByVal _Action As Byte, ByVal nBgIndex As UInt32, Optional ByVal pgNum As Integer = -1)
        Dim rect As Rectangle = WORKAREA_RECT_CURRENT

        If (pgNum >= 0) Then

            If (frmGr.BoardSave.Cnt() > pgNum) Then

                Dim sheet As CWorkSheet = CType(frmGr.BoardSave.WorkSheets(pgNum), CWorkSheet)
                rect = sheet.calibrationRect

            End If

        Else
            Dim currentSheet As CWorkSheet = frmGr.BoardSave.GetCurrentWorkSheet

            rect = currentSheet.calibrationRect
        End If


        Dim actionData As New PNFOBJ_ActionBase(nBgIndex, rect)
        socketClient.SendDocAction((MakeDocHeader(_type, _type, _Action, 0, actionData.TotalSize, False, pgNum)), actionData)
        ConsoleWriteLine("Send Action : {0},  Page : {1}", _Action.ToString, pgNum)

    End Sub

    ''' <summary>
    ''' Announces the current page offset to the session. frmGr.GetOffSet is passed as the page
    ''' number, and the marker direction is reset first. The loading bar is shown only while the
    ''' send runs.
    ''' </summary>
    Public Sub SendMoveAction()
        If (Module_Network.m_bStreamConnect) Then
            Module_Network.m_bMarkerFirstDirection = 0
            LoadingProcessBarStart()
            SendAction(PNF_NET_SEL_TYPE1.PNF_NET_SEL_EVENT, PNF_NET_SEL_TYPE2.PNF_NET_SEL_OFFSET, PNF_NET_SEL_OFFSET.PNF_NET_SEL_BSET_OFFSET, (frmGr.GetOffSet)) 'notify offset to client
            LoadingProcessBarEnd(False)
        End If
    End Sub


    ''' <summary>
    ''' Replies to the server about a user's state. This goes through SendServer rather than the
    ''' document channel used by the other sends.
    ''' </summary>
    Public Sub SendClientState(ByVal trgId As String, ByVal _type As Byte, ByVal _nextAction As Byte)
        ConsoleWriteLine("SendClientState trgId={0} type={1}", trgId, _type)
        Dim user As PNFMSG_UsrType = New PNFMSG_UsrType(trgId, _type, _nextAction)

        socketClient.SendServer(PNFMessageAction.PNF_MSG_USRACT_REPLY, user)
    End Sub



    ''' <summary>
    ''' Sends an edit of one or more figures. Each figure is copied into editFig, so later changes
    ''' to the caller's figures do not affect the payload. Every element of fgArray must be a
    ''' CFigure, or the loop cast throws. An empty list sends nothing.
    ''' </summary>
    Public Sub SendEditFigure(ByVal editFig As PNFOBJ_Edit, ByVal fgArray As ArrayList)

        For Each chgFig As CFigure In fgArray
            Dim Fig As New CFigure()
            chgFig.CopyTo(Fig)
            editFig.AddEditItemWithFigure = Fig
        Next

        If (fgArray.Count > 0) Then


            ' A shift edit uses the first figure's endpoints, scaled by 1000, and its ObjSeq as
            ' the header object id. Other edit kinds send object id 0.
            If (editFig.GetNextStep = PNF_EDIT_ACTIONTYPE.PNF_EDIT_SHIFT) Then 'only one figure 
                Dim chgGigure As CFigure = DirectCast(fgArray(0), CFigure)
                editFig.SetEditLine = New PNFOBJ_Edit_Line_Item(New Point(chgGigure.m_ptStart.X * 1000, chgGigure.m_ptStart.Y * 1000), New Point(chgGigure.m_ptEnd.X * 1000, chgGigure.m_ptEnd.Y * 1000))
                SendAllFigure((MakeDocHeader(PNF_TEXT_TYPE.PNF_TT_EDIT, 0, 0, chgGigure.m_ObjSeq, editFig.TotalSize, False)), editFig)
            Else
                SendAllFigure((MakeDocHeader(PNF_TEXT_TYPE.PNF_TT_EDIT, 0, 0, 0, editFig.TotalSize, False)), editFig)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Sends a text-box edit as a change-text edit with figure count 1. Bounds and size are scaled
    ''' by 1000, and the font size is rounded to a whole number.
    ''' </summary>
    Public Sub SendEditText(ByVal editFig As PNFOBJ_Edit, ByVal ChgText As TransparentRichTextBox)

        Dim ptStart As New Point(ChgText.Bounds.Location.X * 1000, ChgText.Bounds.Location.Y * 1000)
        Dim ptEnd As New Point(ChgText.Bounds.Right * 1000, ChgText.Bounds.Bottom * 1000)

        ' The format puts the text box object in slot {2} and the alignment in slot {3}.
        ConsoleWriteLine("SendEditText ptStart={0} ptEnd={1} align={3} text=[{2}]", ptStart, ptEnd, ChgText, ChgText.SelectionAlignment)

        Dim textBoxItem As PNFOBJ_TextSelect = New PNFOBJ_TextSelect(ChgText.Font.FontFamily.Name, Math.Round(ChgText.Font.Size), ChgText.ForeColor, ChgText.Text, ptStart, ptEnd, ChgText.SelectionAlignment)
        editFig.SetText = textBoxItem

        editFig.SetFigCount = 1
        editFig.SetTextLength = textBoxItem.GetTextLength
        editFig.SetTextSize = New Size(ChgText.Bounds.Width * 1000, ChgText.Bounds.Height * 1000)
        SendAllFigure(MakeDocHeader(PNF_TEXT_TYPE.PNF_TT_EDIT, 0, PNF_EDIT_ACTIONSUB.PNF_EDITSUB_CHG_TEXT, ChgText.m_objId, editFig.TotalSize, False), editFig)

        ' Clears the original-text flag once the edited text has been sent.
        bEditOriginalText = False

    End Sub


    ''' <summary>
    ''' Sends a shape figure using its own mode, sub-mode and ObjSeq, with command 0. It always
    ''' returns True.
    ''' </summary>
    Public Function SendShape(ByVal srcFg As CFigure) As Boolean


        Dim msgHeader As New PNFMSG_DocHeader()
        Dim _base As New PNFOBJ_FigureBase(srcFg)
        ConsoleWriteLine("SendShape ptStart={0} ptEnd={1} type={2}", srcFg.m_ptStart, srcFg.m_ptEnd, srcFg.m_nMode)
        MakeDocHeader(srcFg.m_nMode, srcFg.m_nSubMode, 0, srcFg.m_ObjSeq, _base.TotalSize, False).CopyTo(msgHeader)
        SendAllFigure(msgHeader, _base)
        Return True
    End Function


#Region "Image"

    ''' <summary>
    ''' Sends an image object to the session and returns False only when there is no file name to
    ''' send. Paths containing "Gallery\Note" count as local, and only their file name is sent
    ''' without an upload. Any other path is uploaded first, and UploadImage's returned name is
    ''' used.
    ''' </summary>
    Public Function SendImage(ByVal _fUrl As String, ByVal ptStart As PointF, ByVal ptEnd As PointF, ByVal nObjId As UInt32, nFigAngle As Double) As Boolean

        Dim fileName As String = String.Empty
        Dim bLocal As Boolean = False

        If (_fUrl.Contains("Gallery\Note")) Then
            fileName = System.IO.Path.GetFileName(_fUrl)
            bLocal = True
            ConsoleWriteLine("Send Local backgroundImage : {0}", _fUrl)

        Else
            fileName = UploadImage(_fUrl, ptStart, ptEnd, True, False)
            ConsoleWriteLine("Send backgroundImage : {0}", _fUrl)
        End If


        If (String.IsNullOrEmpty(fileName)) Then
            Return False
        End If


        Dim urlItem As New PNFOBJ_File(fileName, ptStart, ptEnd, nFigAngle)

        Dim msgHeader As New PNFMSG_DocHeader()
        ' Empty start and end points mark a background image rather than a positioned one. Paths
        ' containing "MINTCapture" are sent as captures; others are sent as image backgrounds,
        ' with a separate action for local files.
        If (ptStart = Point.Empty And ptEnd = Point.Empty) Then

            If (_fUrl.Contains("MINTCapture")) Then
                MakeDocHeader(PNF_BG_TYPE.PNF_BG_CAPTURE, PNF_BG_TYPE.PNF_BG_CAPTURE, PNFOBJ_ActionType.PNF_ACT_IMAGE_OBJECT, nObjId, urlItem.TotalSize, False).CopyTo(msgHeader)
            Else
                MakeDocHeader(PNF_BG_TYPE.PNF_BG_IMAGE, PNF_BG_TYPE.PNF_BG_IMAGE, If(bLocal, PNFOBJ_ActionType.PNF_ACT_IMAGE_LOCAL_OBJECT, PNFOBJ_ActionType.PNF_ACT_IMAGE_OBJECT), nObjId, urlItem.TotalSize, False).CopyTo(msgHeader)
            End If

        Else
            ' An image with a position is sent under the free-text type with its points and angle.
            MakeDocHeader(PNF_TEXT_TYPE.PNF_TT_FREE, PNF_TEXT_TYPE.PNF_TT_FREE, PNFOBJ_ActionType.PNF_ACT_IMAGE_OBJECT, nObjId, urlItem.TotalSize, False).CopyTo(msgHeader)
        End If

        SendAllFigure(msgHeader, urlItem)

        Return True
    End Function

    ''' <summary>
    ''' Announces an uploaded file by URL as a background upload action, always on page 0.
    ''' </summary>
    Public Sub UploadFile(ByVal sUsrId As String, ByVal sUrl As String)

        Dim fileInfo As PNFOBJ_File = New PNFOBJ_File(sUrl)
        Dim msgHeader As New PNFMSG_DocHeader()

        MakeDocHeader(PNF_BG_TYPE.PNF_BG_UPLOAD, 0, PNFOBJ_ActionType.PNF_ACT_IMAGE_OBJECT, 0, fileInfo.TotalSize, False, 0).CopyTo(msgHeader)
        SendAllFigure(msgHeader, fileInfo)

    End Sub

#End Region

#Region "client state"
    ''' <summary>
    ''' Exposes socketClient's pause flag for reading.
    ''' </summary>
    Public ReadOnly Property GetSocketPause As Boolean
        Get
            Return socketClient.m_bPause
        End Get
    End Property


    ''' <summary>
    ''' Sets socketClient's pause flag and logs each change.
    ''' </summary>
    Public WriteOnly Property SetSocketPause As Boolean
        Set(ByVal value As Boolean)
            ConsoleWriteLine("SetSocketPause=" & value.ToString)
            socketClient.m_bPause = value
        End Set
    End Property
    Public Function GetSocketRecvStatus() As Boolean
        Return socketClient.IsReceiving
    End Function

    Public ReadOnly Property GetUserType As Byte
        Get
            Return socketClient.GetUserType
        End Get
    End Property

    ''' <summary>
    ''' Maps this client's role and receive state to a status image code. Auth and guest users show
    ''' busy-auth when they are the current receiver and busy when someone else is receiving. When
    ''' idle, an auth user shows auth and a guest shows waiting. A member shows busy while anything
    ''' is being received and waiting otherwise. Any other user type reaches End Get and yields 0.
    ''' </summary>
    Public ReadOnly Property ClientState As Integer
        Get
            Dim _userId As String = socketClient.GetUserId
            Dim _userType As Byte = socketClient.GetUserType

            Select Case _userType
                Case PNFClientType.PNF_TYPE_AUTH
                    If (m_bRecv) Then
                        If (_userId.Equals(currentRecvId)) Then
                            Return IMG_CLIENT_BUSY_AUTH
                        End If
                        Return IMG_CLIENT_BUSY
                    End If
                    Return IMG_CLIENT_AUTH
                Case PNFClientType.PNF_TYPE_MEMBER
                    If (m_bRecv) Then
                        Return IMG_CLIENT_BUSY
                    End If
                    Return IMG_CLIENT_WATTING
                Case PNFClientType.PNF_TYPE_GUEST
                    If (m_bRecv) Then
                        If (_userId.Equals(currentRecvId)) Then
                            Return IMG_CLIENT_BUSY_AUTH
                        End If
                        Return IMG_CLIENT_BUSY
                    End If
                    Return IMG_CLIENT_WATTING
            End Select
        End Get

    End Property

#End Region

    ''' <summary>
    ''' Builds the common header for every outgoing document message: sequence number, page, object
    ''' type and sub-type, command, time tag, canvas size and user id. When bDraw is True, the
    ''' object id and size are left for SendDrawMove to fill in.
    ''' </summary>
    Private Function MakeDocHeader(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal nCmd As Byte, ByVal nObjId As UInt32, ByVal totalSize As Integer, ByVal bDraw As Boolean, Optional ByVal pgNum As Integer = -1) As PNFMSG_DocHeader
        Dim docHeader As PNFMSG_DocHeader = New PNFMSG_DocHeader


        If Not bDraw Then
            docHeader.objSeqment = nObjId
            docHeader.dtSize = totalSize
        End If
        docHeader.Seqment = Module_Network.GetSequence

        ' A pgNum of -1 means the current offset, clamped so that negatives become 0.
        ' Convert.ToByte throws for values outside 0..255.
        docHeader.pgNum = Convert.ToByte(If(pgNum.Equals(-1), (If(frmGr.GetOffSet <= 0, 0, frmGr.GetOffSet)), pgNum))
        docHeader.SetObjType = nMode
        docHeader.SetObjTypeSub = nSubMode
        docHeader.objCmd = nCmd


        ' Event commands for offset, background colour, reset and cancel carry a calibration-size
        ' code in objCmdSub. Every other header carries the current m_nDrawCount, which stroke
        ' receivers read as the point count.
        If (nMode = PNF_NET_SEL_TYPE1.PNF_NET_SEL_EVENT) Then
            Select Case nCmd
                Case PNF_NET_SEL_TYPE2.PNF_NET_SEL_OFFSET,
                     PNF_NET_SEL_TYPE2.PNF_NET_SEL_BGCOLOR,
                     PNF_NET_SEL_TYPE2.PNF_NET_SEL_RESET,
                     PNF_NET_SEL_TYPE2.PNF_NET_SEL_CANCEL
                    docHeader.objCmdSub = CByte(GetCaliSizeFromWorkToStream(WORKAREA_RECT_CURRENT))
                Case Else
                    docHeader.objCmdSub = Convert.ToByte(m_nDrawCount)
            End Select
        Else
            docHeader.objCmdSub = Convert.ToByte(m_nDrawCount)
        End If

        docHeader.ChKey = 1
        docHeader.RecvType = 0
        docHeader.reserved2 = 0
        ' File time counts 100-nanosecond ticks; dividing by 10^8 gives 10-second units, small
        ' enough for Convert.ToInt32.
        docHeader.timeTag = Convert.ToInt32((DateTime.Now.ToFileTimeUtc() / (10 ^ 8)))

        ' The canvas size is always the current client size of frmGr.picMain, whether the header
        ' object already exists or is created here.
        If docHeader.canvasSize Is Nothing Then
            docHeader.canvasSize = New PNFOBJ_Pos(frmGr.picMain.ClientSize)
        Else
            docHeader.canvasSize.SetValue = New Point(frmGr.picMain.ClientSize.Width, frmGr.picMain.ClientSize.Height)
        End If
        docHeader.SetUserId = socketClient.GetUserId

        Return docHeader
    End Function

    ''' <summary>
    ''' Applies a pen selection received from the session. If this client holds authority, either
    ''' idle or as the current receiver, the settings go straight onto frmGr. Otherwise they are
    ''' stored per currentRecvId for drawing that user's strokes.
    ''' </summary>
    Public Sub SelectAction(ByVal nMode As Integer, ByVal _color As Color, ByVal _thick As Integer, canvasSize As Point)

        Dim currentState As Integer = Me.ClientState

        If (currentState = IMG_CLIENT_AUTH Or currentState = IMG_CLIENT_BUSY_AUTH) Then

            frmGr.SetModeChange(nMode, nMode)
            frmGr.SetColor(_color)
            frmGr.SetThick(_thick)

            Return
        End If


        Select Case nMode
            Case PNF_PEN_SELECT.PNF_SELMODE_PEN
                ' Removing both colour and thickness when the colour key exists assumes the two
                ' dictionaries hold the same keys. Add would throw if the thickness key remained.
                If (m_Net_PenColor.ContainsKey(currentRecvId)) Then
                    m_Net_PenColor.Remove(currentRecvId)
                    m_Net_PenThick.Remove(currentRecvId)
                End If

                m_Net_PenColor.Add(currentRecvId, _color)
                m_Net_PenThick.Add(currentRecvId, _thick)

            Case PNF_PEN_SELECT.PNF_SELMODE_BLD_PEN
                If (m_Net_BPenColor.ContainsKey(currentRecvId)) Then
                    m_Net_BPenColor.Remove(currentRecvId)
                    m_Net_BPenThick.Remove(currentRecvId)
                End If

                m_Net_BPenColor.Add(currentRecvId, _color)
                m_Net_BPenThick.Add(currentRecvId, _thick)

            Case PNF_PEN_SELECT.PNF_SELMODE_HPEN
                If (m_Net_HPenColor.ContainsKey(currentRecvId)) Then
                    m_Net_HPenColor.Remove(currentRecvId)
                    m_Net_HPenThick.Remove(currentRecvId)
                End If
                ' A highlighter colour with zero alpha is made fully opaque with the same RGB, so
                ' it does not draw invisibly.
                m_Net_HPenColor.Add(currentRecvId, If(_color.A > 0, _color, Color.FromArgb(255, _color.R, _color.G, _color.B)))


                m_Net_HPenThick.Add(currentRecvId, _thick)

        End Select
    End Sub

    ''' <summary>
    ''' Wait callback for an image download. It acts only when timedOut is True. The failure
    ''' resource image is then placed exactly where the downloaded image would have gone, and the
    ''' pending request is aborted.
    ''' </summary>
    Private Shared Sub TimeoutCallback(ByVal state As Object, ByVal timedOut As Boolean)
        If timedOut Then
            Dim myRequestState As RequestState = CType(state, RequestState)
            ConsoleWriteLine("TimeoutCallback>>>>")
            Dim objType As Integer = -1
            Dim img As Image = Nothing
            objType = myRequestState.objType
            Dim pageNumber As Integer = myRequestState.PageNumber
            img = My.Resources.failure

            ' A background image goes onto its page. A capture goes onto the following page
            ' (pageNumber + 1). Anything else is placed as an object, marshalled to frmGr's UI
            ' thread when called from another thread.
            If (objType = PNF_BG_TYPE.PNF_BG_IMAGE) Then
                myRequestState.frmGr.SetRecvBKImage(img, pageNumber, True)
            ElseIf (objType = PNF_BG_TYPE.PNF_BG_CAPTURE) Then
                ConsoleWriteLine("BackGround Image Add")
                myRequestState.frmGr.SetRecvBKImage(img, pageNumber + 1, True)
            ElseIf (myRequestState.frmGr.InvokeRequired) Then
                myRequestState.frmGr.BeginInvoke(New Action(Sub()
                                                                ' m_bRecv is held True while the image is placed and
                                                                ' cleared afterwards, so ClientState reports busy
                                                                ' during placement.
                                                                If Not m_bRecv Then
                                                                    m_bRecv = True
                                                                End If
                                                                myRequestState.frmGr.SetRecvImage2(img, myRequestState.startPoint, myRequestState.endPoint, myRequestState.LastAngle, myRequestState.PageNumber, CUInt(myRequestState.objSeq), myRequestState.UserId, False)
                                                                m_bRecv = False
                                                            End Sub))
            Else
                If Not m_bRecv Then
                    m_bRecv = True
                End If
                myRequestState.frmGr.SetRecvImage2(img, myRequestState.startPoint, myRequestState.endPoint, myRequestState.LastAngle, myRequestState.PageNumber, CUInt(myRequestState.objSeq), myRequestState.UserId, False)
                m_bRecv = False
            End If

            If myRequestState.request IsNot Nothing Then
                myRequestState.request.Abort()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Completes an image download. It decodes the response stream into an Image and routes it by
    ''' object type in the same way as TimeoutCallback. Decode or placement errors are reported
    ''' inside; the stream and response are always closed in the Finally block.
    ''' </summary>
    Private Shared Sub RespCallback(ByVal asynchronousResult As IAsyncResult)
        Try
            ConsoleWriteLine("RespCallback>>>>>>>>>>>>")
            Dim myRequestState As RequestState = CType(asynchronousResult.AsyncState, RequestState)
            Dim myHttpWebRequest As HttpWebRequest = myRequestState.request
            myRequestState.response = CType(myHttpWebRequest.EndGetResponse(asynchronousResult), HttpWebResponse)
            Dim objType As Integer = -1
            Dim img As Image = Nothing
            Dim responseStream As Stream = myRequestState.response.GetResponseStream()
            ConsoleWriteLine("RespCallback myRequestState.objSeq = {0}", myRequestState.objSeq)

            Try
                objType = myRequestState.objType
                Dim pageNumber As Integer = myRequestState.PageNumber
                img = Image.FromStream(responseStream)

                ' Background images replace the page's background, captures go onto the next page,
                ' and other types become positioned objects with the stored points, angle, page,
                ' sequence and user id.
                If (objType = PNF_BG_TYPE.PNF_BG_IMAGE) Then
                    myRequestState.frmGr.SetRecvBKImage(img, pageNumber, False)
                ElseIf (objType = PNF_BG_TYPE.PNF_BG_CAPTURE) Then
                    ConsoleWriteLine("BackGround Image Add")
                    myRequestState.frmGr.SetRecvBKImage(img, pageNumber + 1, False)
                ElseIf (myRequestState.frmGr.InvokeRequired) Then
                    myRequestState.frmGr.BeginInvoke(New Action(Sub()
                                                                    If Not m_bRecv Then
                                                                        m_bRecv = True
                                                                    End If
                                                                    myRequestState.frmGr.SetRecvImage2(img, myRequestState.startPoint, myRequestState.endPoint, myRequestState.LastAngle, myRequestState.PageNumber, CUInt(myRequestState.objSeq), myRequestState.UserId, False)
                                                                    m_bRecv = False
                                                                End Sub))
                Else
                    If Not m_bRecv Then
                        m_bRecv = True
                    End If
                    myRequestState.frmGr.SetRecvImage2(img, myRequestState.startPoint, myRequestState.endPoint, myRequestState.LastAngle, myRequestState.PageNumber, CUInt(myRequestState.objSeq), myRequestState.UserId, False)
                    m_bRecv = False
                End If

            Catch ex As WebException
                PNFMsgBox("Download Image Fail : " & ex.Message)
            Catch ex As Exception
                ConsoleWriteLine("Image download err - " & ex.Message)
            Finally
                responseStream.Close()
                myRequestState.response.Close()
            End Try

        Catch e As WebException
            ConsoleWriteLine(vbLf & "RespCallback Exception raised!")
            ConsoleWriteLine(vbLf & "Message:{0}", e.Message)
            ConsoleWriteLine(vbLf & "Status:{0}", e.Status)
        End Try

        ConsoleWriteLine("RespCallback>>>>>>>>>>>>END")
    End Sub


End Class
