' Implements a set of whiteboard form actions. It fits recognized text into a rectangle as a new
' text figure, hands text to a new Outlook mail, and changes the z-order of selected figures,
' either by reordering FigureL locally or by stamping network order keys while streaming. It also
' writes and checks encoded license files under %AppData%\Miralix, fills broadcast and join
' settings on BoardSave, and replays remote strokes. Remote strokes arrive as a down event
' (DrawActionDown, which builds the figure in SetRecvFigure) followed by move events
' (DrawActionMove). Those events share per-user state in m_RecvStroke, m_RecvFigList and the
' m_Net_* style tables, keyed by user id.
Imports Twitterizer
Imports System.Drawing.Imaging

Imports System.Runtime.InteropServices

Imports System.IO

Imports System.Security.Cryptography

Imports System.Text

Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal



Imports EvernoteSDK

Imports System.Web

Imports Spring.Social.OAuth1
Imports Spring.Social.Dropbox.Api
Imports Spring.Social.Dropbox.Connect
Imports Spring.Social.Dropbox.Ioc
Imports System.Diagnostics.Eventing.Reader
Imports BizCom

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements Microsoft.StylusInput.IStylusAsyncPlugin


    'Figures collected for Group

    Public Sub TransTextToMake(ByVal transString As String, ByVal posRect As RectangleF)
        ' Candidate font sizes in ascending order; the loop below walks them and keeps the size
        ' whose measured text width comes closest to posRect.Width.
        Dim nFontSizeArr() As Single = {8, 9, 10, 11, 12, 14, 16, 18, 22, 26, 32, 38, 44, 52}
        Dim nFontSize As Single = 8
        Dim nDivX As Single = 0
        Dim nDivY As Single = 0
        Dim lastSize As SizeF

        ' Clears the selection and resets the recorded original edit rectangle and angle, the same
        ' reset SetSendEditMoveFigures does when nothing is selected.
        SetFigUnSelect()
        EditOriginalFiguresRect = RectangleF.Empty
        EditOriginalFiguresAngel = 0
        ' The first size is always accepted because nDivX and nDivY start at 0. After that, the
        ' loop stops as soon as the width error grows. Only the width decides; the height error is
        ' just recorded and logged. Example: posRect width 100, measured widths 60, 68, …, 105,
        ' 120 give errors 40, 32, …, 5, 20. The jump from 5 to 20 exits, so the size that measured
        ' 105 is kept, with lastSize as its figure size.
        For Each fontS As Single In nFontSizeArr
            Dim wordFont = New Font(frmMDI.GetDefaultFontName(), Convert.ToSingle(fontS), FontStyleByFontName(frmMDI.GetDefaultFontName()), GraphicsUnit.Point)
            Dim size As SizeF = GetMeasureString(transString, wordFont, 9999)
            Dim divX = Math.Abs(size.Width - posRect.Width)
            Dim divY = Math.Abs(size.Height - posRect.Height)
            ConsoleWriteLine("fontSize={4} divX ={0} divXLast={1} divY={2} divYLast={3}", divX, nDivX, divY, nDivY, fontS)
            If (nDivX = 0 And nDivY = 0) Then

            ElseIf divX > nDivX Then
                Exit For
            End If

            nDivX = divX
            nDivY = divY
            nFontSize = fontS
            lastSize = size
        Next
        ' CreateFigure (insert, text)
        Dim TransFig As CFigure = SetFigureList(9, 9, New PointF(posRect.Left, posRect.Top), New PointF(posRect.Left + _
                                                                                                      lastSize.Width, posRect.Top + lastSize.Height), False, False)


        ' The font size is the fitted one, so the text drawn should match lastSize, which set the
        ' figure's end point above.
        TransFig.m_FontName = frmMDI.GetDefaultFontName()
        TransFig.m_FontSize = nFontSize

        TransFig.m_Color = frmMDI.GetDefaultFontColor()
        TransFig.m_text = transString


        ' The figure goes through RTB_Make, gets m_bDrawText set, and is then committed with
        ' RTB_LostFocus(True) before the layer is rebuilt.
        RTB_Make(TransFig, False)
        TransFig.m_bDrawText = True

        RTB_LostFocus(True)
        ' The layer bitmap is cleared to transparent so that ReDrawBitmap repaints it from the
        ' figure list. SnapShot(False) then records the resulting state.
        m_GrBmp.Clear(Color.Transparent)
        picMain.Invalidate()

        ReDrawBitmap(False)

        SnapShot(False)
        picMain.Invalidate()
        If picEditLayer.Visible = True Then picEditLayer.Invalidate()

    End Sub

    ''' <summary>
    ''' Reuses a running Outlook through GetActiveObject when any OUTLOOK process exists, and
    ''' otherwise starts a new instance. If starting it fails, a message is shown and the method
    ''' returns. Any later failure, including CreateItem on a Nothing left by TryCast, lands in the
    ''' outer Catch and shows the combined message instead.
    ''' </summary>
    Public Sub TranslateToEmail(ByVal sTrans As String)

        Dim curWorkSheet As CWorkSheet = BoardSave.GetCurrentWorkSheet
        Dim inOutlook As Integer

        Try
            Dim myApp As Microsoft.Office.Interop.Outlook._Application
            myApp = Nothing
            Dim myMail As Microsoft.Office.Interop.Outlook._MailItem
            Dim myAppliedProcesses() As System.Diagnostics.Process
            myAppliedProcesses = System.Diagnostics.Process.GetProcessesByName("OUTLOOK")
            inOutlook = myAppliedProcesses.Length
            If inOutlook = 0 Then
                Try
                    myApp = New Microsoft.Office.Interop.Outlook.Application()
                Catch ex As Exception
                    MsgBox(CBizCom.PSMGetString(1076))
                    Return
                End Try
            Else
                myApp = TryCast(System.Runtime.InteropServices.Marshal.GetActiveObject("Outlook.Application"), Microsoft.Office.Interop.Outlook.Application)
            End If

            ' The mail gets the worksheet title as its subject and the passed text as its body.
            ' The recipient is left empty.
            myMail = myApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)

            myMail.Subject = frmMDI.GetWorkSheetTitle()
            myMail.Body = sTrans
            myMail.To = ""

            ' Display(False) opens the mail window non-modally, so this method returns while the
            ' window stays open for the user.
            myMail.Display(False)
            myApp = Nothing

            myMail = Nothing

        Catch ex As Exception
            MsgBox(CBizCom.PSMGetString(1559) & vbNewLine & CBizCom.PSMGetString(1586))
        End Try
    End Sub

    ''' <summary>
    ''' True when at least one process named OUTLOOK is running; this is the same count test
    ''' TranslateToEmail does inline.
    ''' </summary>
    Private Function CheckOpenOutlook() As Boolean

        Dim myAppliedProcesses() As System.Diagnostics.Process
        myAppliedProcesses = System.Diagnostics.Process.GetProcessesByName("OUTLOOK")

        Dim inOutlook As Integer = myAppliedProcesses.Length
        If inOutlook > 0 Then

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' zOrder 1 brings the selection to the front; any other value sends it to the back. Nothing
    ''' happens with an empty selection or with only one figure on the page. While streaming,
    ''' FigureL is not reordered here. Instead, each selected figure gets an m_orderKey: a positive
    ''' random figure id for front, a negative one for back.
    ''' </summary>
    Public Sub SetFigZOrder(ByVal zOrder As Integer)

        If m_SelFig.Count = 0 Then
            Return
        End If
        If FigureL.Count = 1 Then
            Return
        End If

        Dim sendList As ArrayList = Nothing

        If m_bStreamConnect = True Then

            If zOrder = 1 Then 'front
                For Each Fig As CFigure In m_SelFig.ToArray
                    Fig.m_orderKey = Module_Network.GetRandomFigureID

                Next
                sendList = m_SelFig
            Else 'back
                ' Back case: each selected figure is stamped with its selection index in m_idx and
                ' copied into a new list. PairComparerReverse then decides the order in which the
                ' negative keys are handed out.
                sendList = New ArrayList
                Dim c As Integer = 0
                For Each Fig As CFigure In m_SelFig
                    Fig.m_idx = c
                    sendList.Add(Fig)
                    c += 1
                Next
                sendList.Sort(New PairComparerReverse)
                For Each Fig As CFigure In sendList
                    Fig.m_orderKey = -1 * Module_Network.GetRandomFigureID
                Next
            End If

        Else

            If zOrder = 1 Then 'front
                ' Removing and re-appending in selection order leaves the selection on top,
                ' last-selected topmost. Example: FigureL [A,B,C] with selection [A,B] becomes
                ' [C,A,B].
                For Each Fig As CFigure In m_SelFig.ToArray
                    FigureL.Remove(Fig)
                    FigureL.Add(Fig)
                Next
            Else 'back
                Dim nCount As Integer = m_SelFig.Count
                ' Walking the selection backwards and inserting each figure at index 0 keeps the
                ' figures in their selected order at the bottom. Example: [A,B,C] with selection
                ' [B,C] inserts C, then B, giving [B,C,A].
                For i As Integer = nCount - 1 To 0 Step -1
                    Dim Fig As CFigure = m_SelFig(i)
                    FigureL.Remove(Fig)
                    FigureL.Insert(0, Fig)
                Next
            End If
        End If

        ' The order edit (sub mode 4) is sent only while the client is in the streaming-pen state.
        ' In the back case the list is re-sorted with PairComparer before sending. That list is a
        ' separate ArrayList, so clearing it afterwards leaves m_SelFig intact. The front case
        ' sends m_SelFig itself and does not clear it.
        If m_bStreamConnect AndAlso frmMDI.ClientState = State.STREAMING_PEN Then
            If zOrder = 2 Then

                sendList.Sort(New PairComparer)
                ' 4 = set order
                frmMDI.SendEditFigure(New PNFOBJ_Edit(0, 4, 1, 1, 0, Color.FromArgb(0, 0, 0, 0), 1, If(zOrder = 1, 1, 0), Point.Empty, 0), sendList)
                sendList.Clear()
                sendList = Nothing
            Else
                frmMDI.SendEditFigure(New PNFOBJ_Edit(0, 4, 1, 1, 0, Color.FromArgb(0, 0, 0, 0), 1, If(zOrder = 1, 1, 0), Point.Empty, 0), sendList)
            End If
        End If

        ' Redraw, invalidate and snapshot run in both the local and the streaming branch.
        ReDrawBitmap()

        picMain.Invalidate()
        SnapShot(True)
    End Sub

    'CRYPT Function
    Public Function SetCrypt(Optional ByVal sKey As String = "") As Boolean

        ' m_bTextConvert is set to USED before any encoding is tried. EncodingCrypt is attempted
        ' with a fresh SecurityMake and retried once with another. The function returns False only
        ' when both attempts fail.
        m_bTextConvert = CryptResult.USED

        Dim cry As New SecurityMake
        If cry.EncodingCrypt() = False Then
            cry.Dispose()
            cry = Nothing

            cry = New SecurityMake
            If cry.EncodingCrypt() = False Then
                ConsoleWriteLine("Encoding Crypt Error")
                Return False

            End If


        End If
        Return True
    End Function

    ''' <summary>
    ''' Encodes ObvanorModelCode with SecurityMake and writes it to %AppData%\Miralix\cache2,
    ''' creating the folder when missing and overwriting any existing file. On any exception it
    ''' disposes the object and retries the encode and write once with a new one. If that also
    ''' fails, it logs and returns False; otherwise it returns True.
    ''' </summary>
    Public Function SetObvanorPenModelCode() As Boolean

        Dim sEncodeCrypt As String = String.Empty
        Dim cry As New SecurityMake("ObvanorModelCode", ObvanorModelCode.ToString)
        Dim sCachePath As String = String.Empty
        Dim bSucceeded As Boolean

        Try

            sEncodeCrypt = cry.GetEncodingCrypt()
            sCachePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Miralix"
            '                      ApplicationData             = "C:\Users\[username]\AppData\Roaming"


            If Directory.Exists(sCachePath) = False Then
                Directory.CreateDirectory(sCachePath)
            End If

            ' Writes to %AppData%\Miralix\cache2. This is a different file from the "cache" that
            ' DeleteOCRLicense removes.
            My.Computer.FileSystem.WriteAllText(
             sCachePath & "\cache2", sEncodeCrypt, False)            ' False – existing file overwritten


        Catch ex As Exception

            Try
                cry.Dispose()

                cry = New SecurityMake("ObvanorModelCode", ObvanorModelCode.ToString)
                sEncodeCrypt = cry.GetEncodingCrypt
                My.Computer.FileSystem.WriteAllText(
              sCachePath & "\cache2", sEncodeCrypt, False)
            Catch ex1 As Exception
                ConsoleWriteLine("Encoding Crypt Error : {0}", ex1.Message)
                bSucceeded = False
                Return bSucceeded
            End Try

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns the DecodingCrypt result as its CryptResult value; these are the same states
    ''' DeleteOCRLicense takes to choose what to delete.
    ''' </summary>
    Public Function CheckCrypt() As Integer

        Dim cry As New SecurityMake()

        Dim resultCrypt As CryptResult = CType(cry.DecodingCrypt(), CryptResult)
        cry.Dispose()

        Return resultCrypt

    End Function

    ''' <summary>
    ''' If the first deletion throws, it is logged and tried once more. An exception on the retry is
    ''' swallowed, so callers never see a failure.
    ''' </summary>
    Public Sub DeleteOCRLicense(ByVal cryptState As Integer)
        Try
            DeleteOCRLicense_Directory_File(cryptState)
        Catch ex As Exception
            ConsoleWriteLine("Delete OCR License error - used handle")
            Try
                DeleteOCRLicense_Directory_File(cryptState)
            Catch ex1 As Exception
            End Try
        End Try

    End Sub
    ''' <summary>
    ''' Acts only when %AppData%\Miralix exists. NOFILE removes the resources folder recursively,
    ''' OVER removes only the cache file, and NOMATCH removes both. Any other state deletes nothing.
    ''' </summary>
    Private Sub DeleteOCRLicense_Directory_File(ByVal cryptState As CryptResult)

        Dim localDirectory As String = String.Format("{0}\Miralix", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))

        If Directory.Exists(localDirectory) Then
            Select Case cryptState
                Case CryptResult.NOFILE
                    If Directory.Exists(localDirectory & "\resources") Then
                        Directory.Delete(localDirectory & "\resources", True)
                    End If
                    Exit Select
                Case CryptResult.OVER
                    If (File.Exists(localDirectory & "\cache")) Then 'config
                        File.Delete(localDirectory & "\cache")
                    End If
                    Exit Select
                Case CryptResult.NOMATCH
                    If Directory.Exists(localDirectory & "\resources") Then
                        Directory.Delete(localDirectory & "\resources", True)
                    End If
                    If (File.Exists(localDirectory & "\cache")) Then 'config
                        File.Delete(localDirectory & "\cache")
                    End If
                    Exit Select
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Starts a new board: deselects the notebook, names the book and pushes a new board save. The
    ''' calibration rectangle is set after PushBoardSave, so it lands on whichever worksheet is
    ''' current once the push has run. Paper boards use the paper default work area; others use the
    ''' SM default. Only then does DoTimeTravel load the board and the preview refresh.
    ''' </summary>
    Public Sub NewBroadcast(ByVal sBookName As String, ByVal bPaper As Boolean)
        frmMDI.UnSelectedNoteBook(2)
        BoardSave.bookName = sBookName
        PushBoardSave(-1, False, False)

        If bPaper = True Then
            BoardSave.GetCurrentWorkSheet.calibrationRect = GetWorkAreaRect(Module_Canvas.GetDefaultWorkAreaType(True))
        Else
            BoardSave.GetCurrentWorkSheet.calibrationRect = GetWorkAreaRect(Module_Canvas.GetDefaultWorkAreaTypeForSM)
        End If

        DoTimeTravel(BoardSave, True, True)
        RefreshPreview(True, True)

    End Sub


    ''' <summary>
    ''' Copies the join credentials onto BoardSave. A null or empty password becomes "". Join type
    ''' 100 maps to GOOGLE and every other value to EMAIL. The stream IP is filled from
    ''' GetLoginDomain only when it is still empty, so an address already set is kept.
    ''' GetLoginDomain receives the raw join type number.
    ''' </summary>
    Public Sub SetStreamingInfo(ByVal sUserId As String, ByVal sUserPwd As String, ByVal sUserName As String, ByVal sJoinType As Integer, _
                                ByVal sFilePath As String, ByVal sCode As String, ByVal sCookie As String, ByVal bPaper As Boolean, ByVal sStreamName As String)

        BoardSave.sJoinID = sUserId
        BoardSave.sJoinPwd = (If(String.IsNullOrEmpty(sUserPwd), "", sUserPwd))
        BoardSave.nJoinType = (If(sJoinType = 100, JoinType.GOOGLE, JoinType.EMAIL))
        BoardSave.sJoinName = sUserName
        BoardSave.sJoinFilePath = sFilePath
        BoardSave.sJoinCode = sCode
        BoardSave.sJoinCookie = sCookie
        BoardSave.bIsPaper = bPaper
        BoardSave.sStreamName = sStreamName
        If String.IsNullOrEmpty(BoardSave.sStreamIP) Then
            BoardSave.sStreamIP = GetLoginDomain(sJoinType)
        End If

    End Sub


    Public Sub ChangeAllowDrop(ByVal bEnabled As Boolean)
        picMain.AllowDrop = bEnabled
        picEditLayer.AllowDrop = bEnabled
    End Sub

    ''' <summary>
    ''' Sends the selection's scale and rotation relative to EditOriginalFiguresRect. A group uses
    ''' the group rectangle, with the scale left at 1 when the original has zero width or height. A
    ''' single selection uses its first figure. Example: original 200x100, group now 300x100, giving
    ''' dScaleW 1.5 and dScaleH 1.
    ''' </summary>
    Private Sub SetSendEditMoveFigures()
        ConsoleWriteLine("SetSendEditMoveFigures Sel Count = {0}", m_SelFig.Count)
        If m_SelFig.Count = 0 Then
            EditOriginalFiguresRect = RectangleF.Empty
            EditOriginalFiguresAngel = 0
            Return
        End If

        Dim dScaleW As Double = 1
        Dim dScaleH As Double = 1
        Dim dAngel As Double = 0
        ' A resized text figure has its scale forced back to 1 and its sub mode switched from 128
        ' to 6, so only its position change is sent.
        Dim nSubMode As Byte = 128 'FLAG_ONLY_POSITION // 0 size 128 angle

        If IsExistGroup() = True Then

            If EditOriginalFiguresRect.Width <> 0 And EditOriginalFiguresRect.Height <> 0 Then
                dScaleW = m_GroupFig.m_Fig.m_Rect.Width / EditOriginalFiguresRect.Width
                dScaleH = m_GroupFig.m_Fig.m_Rect.Height / EditOriginalFiguresRect.Height
            End If

            dAngel = m_GroupFig.m_dAngle
        Else
            Dim oneFig As CFigure = CType(m_SelFig.Item(0), CFigure)
            dScaleW = oneFig.m_Rect.Width / EditOriginalFiguresRect.Width
            dScaleH = oneFig.m_Rect.Height / EditOriginalFiguresRect.Height
            dAngel = oneFig.m_dFigAngle

            Select Case oneFig.m_nMode
                Case 4 'text
                    If dScaleH <> 1 Or dScaleW <> 1 Then
                        dScaleW = 1
                        dScaleH = 1
                        nSubMode = 6 'group, move
                    End If
            End Select

        End If
        ConsoleWriteLine("SetSendEditMoveFigures moveX={4} moveY={5} dScaleW={1} dScaleH={2} dAngel={3}", EditOriginalFiguresRect, _
                         dScaleW, dScaleH, dAngel, m_GroupFig.m_moveY, m_GroupFig.m_moveY)

        ' Values are compared at thousandths. An angle below 0.0005 counts as 0, and a scale of
        ' 0.9996 rounds to 1000, i.e. unchanged. If nothing changed and the mouse down and move
        ' points are equal, no packet is sent.
        If (Math.Round(dAngel * 1000) = 0) And (Math.Round(dScaleW * 1000) = 1000) And (Math.Round(dScaleH * 1000) = 1000) And (m_ptMouseDown.Equals(m_ptMouseMove)) Then
            ConsoleWriteLine("SetSendEditMoveFigures No Change DO NOT SEND DATA !!!")
            Return
        End If

        frmMDI.SendEditFigure(New PNFOBJ_Edit(0, nSubMode, dScaleW, dScaleH, dAngel, Color.FromArgb(0, 0, 0, 0), 0, 0, Point.Empty, 0), m_SelFig)
        ' After a rotation, a second packet with scale 1, angle 0 and the same sub mode follows
        ' the first.
        If dAngel <> 0 Then
            frmMDI.SendEditFigure(New PNFOBJ_Edit(0, nSubMode, 1, 1, 0, Color.FromArgb(0, 0, 0, 0), 0, 0, Point.Empty, 0), m_SelFig)
        End If

    End Sub

    ''' <summary>
    ''' Builds a figure for a new pen (90), highlight (91) or brush (92) stroke. In CREATE_FREE it
    ''' takes the local pen settings; otherwise it takes the sender's entries in the m_Net_* tables
    ''' keyed by sUserId. A remote highlight color is split into an opaque color plus m_nAlpha.
    ''' Example: ARGB(128,255,255,0) becomes color (255,255,255,0) with alpha 128.
    ''' </summary>
    Private Sub SetRecvFigure(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal sUserId As String, ByVal recvFigSeqment As UInt32, ByVal workOrg As Size, _
                              ByVal ptMouseDown As PointF, ByVal ptMouseUp As PointF, ByVal press As Integer, ByVal pgNum As Integer)
        Dim pFig As New CFigure
        pFig.m_nMode = nMode
        pFig.m_nSubMode = nSubMode
        pFig.m_ptStart = ptMouseDown
        pFig.m_ptEnd = ptMouseUp
        pFig.m_nAlpha = GlobalVars.g_AlphaVal
        pFig.m_WorkAreaCur = picMain.ClientSize
        pFig.m_WorkAreaOrg = workOrg
        pFig.m_ObjSeq = recvFigSeqment

        ConsoleWriteLine("SetRecvFigure obj={0} order={1}", pFig.m_ObjSeq, pFig.m_orderKey)

        Select Case nMode
            Case 90 'pen
                pFig.m_Stroke = New CPNFStroke
                If frmMDI.ClientState = State.CREATE_FREE Then
                    pFig.m_Color = m_PenColor
                    pFig.m_nThick = m_PenThick
                Else
                    pFig.m_Color = CType(m_Net_PenColor(sUserId), Color)
                    pFig.m_nThick = CType(m_Net_PenThick(sUserId), Integer)
                End If
            Case 91 'highlight
                pFig.m_Stroke = New CPNFStroke

                If frmMDI.ClientState = State.CREATE_FREE Then
                    pFig.m_Color = m_HPenColor
                    pFig.m_nThick = m_HPenThick
                    pFig.m_nAlpha = Htransparency * 255
                Else
                    Dim outColor As Color = CType(m_Net_HPenColor(sUserId), Color)
                    pFig.m_Color = Color.FromArgb(255, outColor.R, outColor.G, outColor.B)
                    pFig.m_nThick = CType(m_Net_HPenThick(sUserId), Integer)

                    pFig.m_nAlpha = outColor.A
                End If

            Case 92 'brush

                pFig.m_Stroke = New CPNFStroke
                If frmMDI.ClientState = State.CREATE_FREE Then
                    pFig.m_Color = m_BPenColor
                    pFig.m_nThick = m_BPenThick
                Else
                    pFig.m_Color = CType(m_Net_BPenColor(sUserId), Color)
                    pFig.m_nThick = CType(m_Net_BPenThick(sUserId), Integer)
                End If
        End Select
        ' The down point starts the stroke with its pressure, and the stroke's sub mode is set to
        ' the object type.
        pFig.m_Stroke.AddItem(ptMouseDown, press)
        pFig.m_Stroke.m_nSubMode = nMode
        ' On the displayed page the stroke becomes the live one. That is m_Stroke locally, or the
        ' sender's m_RecvStroke entry, where a new stroke replaces that user's previous one. The
        ' figure then goes into FigureL or the sender's m_RecvFigList. Any other valid page gets
        ' the figure in its drawings and has its cache dropped. Out-of-range page numbers are
        ' ignored.
        If pgNum = BoardSave.OffSet Then


            If frmMDI.ClientState = State.CREATE_FREE Then
                m_Stroke = pFig.m_Stroke
                m_Stroke.m_nSubMode = nMode

            ElseIf nMode >= 90 And nMode <= 92 Then
                If m_RecvStroke.ContainsKey(sUserId) Then
                    m_RecvStroke(sUserId) = pFig.m_Stroke
                Else
                    m_RecvStroke.Add(sUserId, pFig.m_Stroke)
                End If
                m_RecvStroke(sUserId).m_nSubMode = nMode
            End If


            pFig.MakeFigure()

            If frmMDI.ClientState = State.CREATE_FREE Then
                FigureL.Add(pFig)
            Else

                If m_RecvFigList.ContainsKey(sUserId) Then
                    m_RecvFigList(sUserId).Add(pFig)
                Else
                    Dim Figs As New ArrayList
                    Figs.Add(pFig)
                    m_RecvFigList.Add(sUserId, Figs)
                End If
            End If
        ElseIf (pgNum <= BoardSave.Cnt() - 1) And (pgNum >= 0) Then

            Dim RecvWorksheetDrawing As CDrawings = BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings
            RecvWorksheetDrawing.Add(pFig, sUserId, False)
            BoardSave.GetWorkSheet(pgNum).DeleteCache()

        End If

    End Sub

    ''' <summary>
    ''' Increments streamDrawStatusCnt and scales the point from the sender's canvas to picMain.
    ''' Example: canvas 1000x800, picMain 500x400, point (200,100) becomes (100,50). The object type
    ''' is passed as both mode and sub mode, and picMain.Size becomes the figure's original work
    ''' area.
    ''' </summary>
    Public Sub DrawActionDown(ByVal nUsrType As Integer, ByVal _header As PNFMSG_DocHeader, ByVal ptMouse As PointF, ByVal nPress As Integer)
        streamDrawStatusCnt += 1

        Dim sUserId As String = _header.GetUserId
        Dim workSize As Size = picMain.Size

        ptMouse.X = (ptMouse.X * (picMain.Width / (_header.canvasSize.GetPos.X)))
        ptMouse.Y = (ptMouse.Y * (picMain.Height / (_header.canvasSize.GetPos.Y)))
        SetRecvFigure(_header.GetObjType, _header.GetObjType, sUserId, _header.objSeqment, workSize, ptMouse, ptMouse, nPress, _header.pgNum)

        If _header.pgNum = BoardSave.OffSet Then

            ' Only on the displayed page: a local user restarts at render index 0 with the move
            ' point at the down point, and any highlight turns off smoothing on m_GrLayer.
            If nUsrType = State.CREATE_FREE Then
                renderIdx = 0
                m_ptMouseMove = ptMouse
            End If

            If _header.GetObjType = 91 Then 'highlight
                m_GrLayer.SmoothingMode = Drawing2D.SmoothingMode.None
            End If

        End If


    End Sub

    ''' <summary>
    ''' Scales the point like DrawActionDown. A local move appends to m_Stroke, which DrawActionDown
    ''' must have created through SetRecvFigure first. A remote move draws only the newest segment
    ''' onto that user's stream bitmap.
    ''' </summary>
    Public Sub DrawActionMove(ByVal nUsrType As Integer, ByVal _header As PNFMSG_DocHeader, ByVal ptMouse As PointF, ByVal nPress As Integer)
        Dim sUserId As String = _header.GetUserId

        ptMouse.X = (ptMouse.X * (picMain.Width / (_header.canvasSize.GetPos.X)))
        ptMouse.Y = (ptMouse.Y * (picMain.Height / (_header.canvasSize.GetPos.Y)))

        If nUsrType = State.CREATE_FREE Then
            m_ptMouseMove = ptMouse
            m_Stroke.AddItem(ptMouse, nPress)

        Else


            Try
                If _header.pgNum = BoardSave.OffSet Then
                    Dim pGr As Graphics
                    Dim pPen As Pen
                    Dim thick As Single
                    ' If no down arrived for this user, one is synthesized one pixel to the left,
                    ' so the point appended next forms a one-pixel segment.
                    If Not m_RecvStroke.ContainsKey(sUserId) Then
                        DrawActionDown(nUsrType, _header, New PointF(ptMouse.X - 1, ptMouse.Y), nPress)
                    End If
                    m_RecvStroke(sUserId).AddItem(ptMouse, nPress)
                    ' While m_bFirst is set, the point is still recorded in the stroke but nothing
                    ' is drawn.
                    If m_bFirst Then
                        ConsoleWriteLine("First Data Skip drawing")
                        Exit Sub
                    End If

                    ' Thickness comes from GetStreamThick with the current picMain size. Pen and
                    ' highlight draw the last segment with DrawLastQuard; brush uses
                    ' DrawBrushByPenPressure. A highlight is drawn fully opaque onto its own
                    ' bitmap from GetStreamHBmpFromUsrId, so its alpha is not part of the pen.
                    Select Case _header.GetObjType
                        Case 90 'pen

                            pGr = Graphics.FromImage(GetStreamBmpFromUsrId(sUserId))
                            pGr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                            thick = GetStreamThick(m_Net_PenThick(sUserId), picMain.Size)


                            pPen = New Pen(m_Net_PenColor(sUserId), thick) 'GlobalValue
                            pPen.LineJoin = Drawing2D.LineJoin.Round
                            pPen.StartCap = Drawing2D.LineCap.Round
                            pPen.EndCap = Drawing2D.LineCap.Round
                            m_RecvStroke(sUserId).DrawLastQuard(pGr, pPen, -1, False)
                            pGr.Dispose()

                        Case 92 'brush
                            pGr = Graphics.FromImage(GetStreamBmpFromUsrId(sUserId))
                            pGr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            thick = GetStreamThick(m_Net_BPenThick(sUserId), picMain.Size)


                            pPen = New Pen(m_Net_BPenColor(sUserId), thick) 'GlobalValue
                            pPen.LineJoin = Drawing2D.LineJoin.Round
                            pPen.StartCap = Drawing2D.LineCap.Round
                            pPen.EndCap = Drawing2D.LineCap.Round
                            m_RecvStroke(sUserId).DrawBrushByPenPressure(pGr, pPen, -1)
                            pGr.Dispose()

                        Case 91 'highlight
                            pGr = Graphics.FromImage(GetStreamHBmpFromUsrId(sUserId))
                            pGr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            thick = GetStreamThick(m_Net_HPenThick(sUserId), picMain.Size)

                            Dim hColor As Color = m_Net_HPenColor(sUserId)
                            Dim txColor As Color = Color.FromArgb(255, hColor.R, hColor.G, hColor.B)
                            pPen = New Pen(txColor, thick) 'GlobalValue
                            pPen.LineJoin = Drawing2D.LineJoin.Round
                            pPen.StartCap = Drawing2D.LineCap.Round
                            pPen.EndCap = Drawing2D.LineCap.Round

                            m_RecvStroke(sUserId).DrawLastQuard(pGr, pPen, -1, False)
                            pGr.Dispose()


                    End Select

                ElseIf (_header.pgNum <= BoardSave.Cnt() - 1) And (_header.pgNum >= 0) Then

                    ' For another valid page, the point is appended to that worksheet's drawings
                    ' under the sender's object segment, and the page cache is dropped.
                    Dim RecvWorksheetDrawing As CDrawings = BoardSave.GetWorkSheet(_header.pgNum).GetCurrentDrawings
                    RecvWorksheetDrawing.AddStroke(ptMouse, nPress, False, _header.GetUserId, _header.objSeqment)
                    BoardSave.GetWorkSheet(_header.pgNum).DeleteCache()

                End If
            Catch ex As Exception
                ' Any exception while handling a remote move is logged and that point is dropped;
                ' nothing is rethrown.
                ConsoleWriteLine("Receive draw move error - {0}", ex.Message)
            End Try

        End If

    End Sub

End Class
