' Exports the board's pages as image files, PDF or multi-page TIFF, shares a quick snapshot of the
' current page through Twitter, Facebook or an Outlook mail draft, and saves and reopens the
' book's own data files. Most exports follow one pattern: start the loading bar, render each
' page's current drawings with MakeScreenShot, keep a clone and dispose the temporary bitmap,
' write the result, dispose the page images, then end the loading bar. Saving serializes a board
' through DataModel_MintNote, writes the object and then packs it twice with CompressionZip.
' Opening rebuilds BoardSave from the same model and then restores the last page and the database
' rows. Both saving and opening clear m_bModified at the end.
Imports AdvImageProc
Imports BizCom
Imports TalreLor
Imports System.Drawing.Imaging
Imports System.IO

Imports Twitterizer2

Imports Spring.Social.Core
Imports Spring.Social.Dropbox
Imports Spring.Social.Dropbox.Api

Imports Microsoft.Office.Interop
Imports System.Security.Cryptography
Imports Microsoft.StylusInput

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements IStylusAsyncPlugin 'Stylus Input


    ''' <summary>
    ''' Overload that exports BoardSave, the board being edited.
    ''' </summary>
    Public Sub SaveFileToPdf(ByVal fileName As String, ByVal bSelectFigure As Boolean)
        SaveFileToPdf(Me.BoardSave, fileName, bSelectFigure)
    End Sub


    ''' <summary>
    ''' ブック情報ファイルのパスをキーにPDF保存
    ''' </summary>
    Function SaveFileToPdfByBookPath(fileName As String, bookName As String, bookId As String) As String
        Module1.ConsoleWriteLine("SaveFileToPdfByBookPath fileName = {0} bookName={2} bookId={1}", fileName, bookId, bookName)
        Dim strInfoPath As String = String.Empty
        ' A Nothing result from SetInfo ends the export early, and the caller gets an empty string
        ' instead of a path.
        If SetInfo(fileName, strInfoPath, False) Is Nothing Then
            Return ""
        End If

        ' The book data is read from the path of the info file by swapping the file name; Replace
        ' swaps every occurrence, so a folder containing the same text would change too.
        strInfoPath = strInfoPath.Replace("info.lol", "book.lol")

        Dim obj = Module_File.GetJsonFromFile(strInfoPath)
        If obj Is Nothing Then
            Return ""
        End If
        Module1.ConsoleWriteLine("SaveFileToPdfByBookPath book info path = {0}", strInfoPath)
        ' The board is built from the parsed JSON dictionary into a local model and is not
        ' assigned to BoardSave, so the open book is left as it is.
        Dim DM As DataModel_MintNote = New DataModel_MintNote(Me, CType(obj, Dictionary(Of String, Object)), strInfoPath)
        DM.m_FileOrgPath = fileName

        Dim bd = DM.GetBoard()

        ' Example: bookName "Notes" and bookId "42" give DEFAULT_PATH\Cache\Notes_[42].pdf.
        Dim savePdfPath As String = BizCom.CBizCom.DEFAULT_PATH & "\Cache\" & bookName & "_[" & bookId & "].pdf"
        ' CreateDirectory does nothing when the folder already exists, so it is safe to call on
        ' every export.
        IO.Directory.CreateDirectory(BizCom.CBizCom.DEFAULT_PATH & "\Cache\")

        ' bSelectFigure is False, so every page of the book goes into a multi-page PDF.
        SaveFileToPdf(CType(bd, CRedo), savePdfPath, False)

        Return savePdfPath
    End Function

    ''' <summary>
    ''' With bSelectFigure, only the current worksheet is rendered and written as a single JPEG to
    ''' fileName. Otherwise each page, or only the pages whose indexes idxArr lists, is rendered and
    ''' converted into one PDF. A Nothing idxArr means all pages.
    ''' </summary>
    Public Sub SaveFileToPdf(ByVal targetBoard As CRedo, ByVal fileName As String, ByVal bSelectFigure As Boolean, Optional ByVal idxArr As ArrayList = Nothing)

        frmMDI.LoadingProcessBarStart()

        Dim w = 0
        Dim h = 0
        Dim cnt As Integer = 0
        ' cnt sizes the image array: the board's page count, or the number of entries in idxArr.
        ' With zero pages, cnt - 1 is -1 and the array is empty.
        If idxArr Is Nothing Then
            cnt = targetBoard.Cnt
        Else
            cnt = idxArr.Count
        End If
        Dim Image(cnt - 1) As Image

        Dim existFigArr As New ArrayList

        If bSelectFigure Then
            ' GetExportImageSize sets w and h from the calibration rectangle of the current
            ' worksheet.
            GetExportImageSize(w, h, targetBoard.GetCurrentWorkSheet.calibrationRect.Size)

            Dim wk_grp As Bitmap = Nothing

            wk_grp = targetBoard.GetCurrentDrawings.MakeScreenShot(w, h, m_GrMain, True)
            If wk_grp IsNot Nothing Then
                ' The clone is kept so the bitmap returned by MakeScreenShot can be released at
                ' once.
                Image(0) = wk_grp.Clone
                wk_grp.Dispose()
            Else
                'エラー
                frmMDI.LoadingProcessBarEnd(False)
                Exit Sub
            End If
        Else
            ' idx counts filled slots apart from i, so the selected pages pack into the front of
            ' the array in board order.
            Dim idx As Integer = 0
            For i = 0 To targetBoard.Cnt - 1
                If idxArr Is Nothing OrElse idxArr.Contains(i) Then
                    Dim wk_grp As CDrawings = targetBoard.GetWorkSheet(i).GetCurrentDrawings
                    ' In this path the size comes from m_MainOrgSize, not from the sheet's
                    ' calibration rectangle as in the single-figure path.
                    GetExportImageSize(w, h, m_MainOrgSize)
                    Dim wsize As New Size(w, h)
                    ConsoleWriteLine("Make Push Image w:{0} h:{1}", w, h)

                    ' m_bSaveImgThick is set on the figures in FigBuf and in every FigRecv list
                    ' only for this screenshot. It is cleared again right after rendering, before
                    ' the failure check can leave the method.
                    For Each fig As CFigure In wk_grp.FigBuf
                        fig.m_bSaveImgThick = True
                    Next
                    For Each key As Object In wk_grp.FigRecv.Keys
                        Dim ff = wk_grp.FigRecv(CStr(key)).ToArray
                        For fi As Integer = 0 To ff.Length - 1
                            Dim fgr As CFigure = ff(fi)
                            fgr.m_bSaveImgThick = True
                        Next
                    Next

                    Dim wk_grp2 = wk_grp.MakeScreenShot(wsize.Width, wsize.Height, m_GrMain)
                    For Each fig As CFigure In wk_grp.FigBuf
                        fig.m_bSaveImgThick = False
                    Next
                    For Each key As Object In wk_grp.FigRecv.Keys
                        Dim ff = wk_grp.FigRecv(CStr(key)).ToArray
                        For fi As Integer = 0 To ff.Length - 1
                            Dim fgr As CFigure = ff(fi)
                            fgr.m_bSaveImgThick = False
                        Next
                    Next

                    ' On a failed render, the images already made are disposed and the loading bar
                    ' is ended before leaving.
                    If wk_grp2 IsNot Nothing Then
                        Image(idx) = wk_grp2.Clone
                        wk_grp2.Dispose()
                    Else
                        'エラー
                        DisposeImages(Image)
                        frmMDI.LoadingProcessBarEnd(False)
                        Exit Sub
                    End If
                    idx += 1
                End If
            Next
        End If

        ' If saving or converting fails, message 1049 is shown and the loading bar below is still
        ' ended.
        Try
            If bSelectFigure Then
                Image(0).Save(Path.GetFullPath(fileName), System.Drawing.Imaging.ImageFormat.Jpeg)
            Else
                Dim S2T As New CSaveToTiff
                S2T.ConvertImgToPdf(Image, Image.Length, fileName)
                S2T = Nothing
            End If
            DisposeImages(Image)
            Image = Nothing
        Catch ex As Exception
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1049))
        End Try

        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' Every page is rendered 1280 pixels wide, with the height kept in proportion to picMain.
    ''' Example: picMain 800x600 gives h2 = 1280*600/800 = 960. The Double quotient is converted to
    ''' Integer.
    ''' </summary>
    Public Sub SaveImgFileToTiff(ByVal fileName As String)
        frmMDI.LoadingProcessBarStart()

        Dim Image(BoardSave.Cnt - 1) As Image

        Dim w2 As Integer = 1280
        Dim h2 As Integer = w2 * Me.picMain.Height / Me.picMain.Width

        ' Before rendering, the work area of every figure in each sheet's current redo entry
        ' (RedoBuf at Offset) is set to the export size, so the figures lay out at that size.
        For Each w1 As CWorkSheet In BoardSave.WorkSheets
            For Each fig As CFigure In CType(w1.RedoBuf(w1.Offset), CDrawings).FigBuf
                fig.m_WorkAreaCur.Width = w2
                fig.m_WorkAreaCur.Height = h2
            Next
        Next

        For i = 0 To BoardSave.Cnt - 1
            ' Unlike the PDF path, this overload of MakeScreenShot takes the page index and
            ' renders that page from the board.
            Dim wk_grp2 = BoardSave.MakeScreenShot(i, w2, h2, m_GrMain)
            If wk_grp2 IsNot Nothing Then
                Image(i) = wk_grp2.Clone
                wk_grp2.Dispose()
            Else
                'エラー
                DisposeImages(Image)
                frmMDI.LoadingProcessBarEnd(False)
                Exit Sub
            End If
        Next
        Dim S2T As New CSaveToTiff
        ' saveMultipage writes all page images into the single TIFF file.
        S2T.saveMultipage(Image, fileName, "TIFF")
        S2T = Nothing
        DisposeImages(Image)
        Image = Nothing

        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ' Disposes the page images that an export made; empty slots are skipped.
    Private Sub DisposeImages(ByVal pages() As Image)
        For Each page As Image In pages
            If page IsNot Nothing Then page.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Writes one image file per page. Page 0 uses fileName as it is, and later pages get "_n"
    ''' before the extension. Example: a.png on a three-page book gives a.png, a_1.png and a_2.png.
    ''' </summary>
    Public Sub SaveImgFileAll(ByVal fileName As String)
        frmMDI.LoadingProcessBarStart()

        Dim nWidth As Integer
        Dim nHeight As Integer
        Dim fileName1 As String

        For fnCnt As Integer = 0 To BoardSave.Cnt - 1

            If fnCnt = 0 Then
                fileName1 = fileName
            Else
                fileName1 = fileName.Substring(0, fileName.LastIndexOf(".")) + "_" + fnCnt.ToString + "." + CUtil.GetFileExt(fileName)
            End If

            Dim wsheet = BoardSave.GetWorkSheet(fnCnt)

            ' A sheet with no calibration rectangle gets WORKAREA_RECT_CURRENT, and the book is
            ' marked modified because the export changed sheet data.
            If wsheet.calibrationRect = RectangleF.Empty Then
                wsheet.calibrationRect = WORKAREA_RECT_CURRENT
                m_bModified = True
            End If

            GetExportImageSize(nWidth, nHeight, wsheet.calibrationRect.Size)

            ' A page whose render returns Nothing is skipped without a message, and the loop goes
            ' on to the next page.
            Dim wk_grp As Bitmap = wsheet.GetCurrentDrawings.MakeScreenShot(nWidth, nHeight, Me.m_GrMain, True)
            If wk_grp IsNot Nothing Then
                ' SaveImgFile chooses the format from the extension and also disposes the bitmap
                ' it is given.
                SaveImgFile(fileName1, wk_grp)
                wk_grp.Dispose()
            End If
        Next
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' Asks for a target file and saves only the current page, sized from its calibration
    ''' rectangle.
    ''' </summary>
    Public Sub SaveImgFileCurPage()
        Dim BackW As Integer
        Dim BackH As Integer
        Me.saveFileDlg.FileName = ""
        Me.saveFileDlg.DefaultExt = "jpg|gif|bmp|png|"
        Me.saveFileDlg.Filter = "jpg Format|*.jpg|gif Format|*.gif|Bitmap Format|*.bmp|png Format|*.png"
        Me.saveFileDlg.AddExtension = True
        If Me.saveFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            frmMDI.LoadingProcessBarStart()

            Dim fileName1 As String = saveFileDlg.FileName

            Dim nCnt As Integer = Me.BoardSave.OffSet

            GetExportImageSize(BackW, BackH, BoardSave.GetCurrentWorkSheet.calibrationRect.Size)

            Dim nbp As Bitmap = Me.BoardSave.GetCurrentDrawings.MakeScreenShot(BackW, BackH, Me.m_GrMain, True)
            If nbp IsNot Nothing Then
                SaveImgFile(fileName1, nbp)
                nbp.Dispose()
            End If

            frmMDI.LoadingProcessBarEnd(False)
        End If
    End Sub

    ''' <summary>
    ''' Renders the current page at picMain size, redraws it onto a new bitmap and saves that as a
    ''' timestamped JPEG in DEFAULT_PATH. Returns the path, or Nothing when rendering fails. An
    ''' nWidth of 0 keeps picMain's size; any other width keeps its aspect ratio. Example: 640 with
    ''' picMain 800x600 gives 640x480.
    ''' </summary>
    Public Function SaveImgFileQuickPage(ByVal nWidth As Integer, ByVal nHeight As Integer) As String
        Dim DefultPath As String = CBizCom.DEFAULT_PATH
        If Not System.IO.Directory.Exists(DefultPath) Then
            System.IO.Directory.CreateDirectory(DefultPath)
        End If
        ' The name has a resolution of one second, so two snapshots taken in the same second get
        ' the same path.
        Dim fileName As String = DefultPath + "\" + System.DateTime.Now.ToString("yyyyMMdd_HHmmss") + ".jpg"
        Dim nCnt As Integer = Me.BoardSave.OffSet
        Dim wk_grp As Bitmap = Me.BoardSave.MakeScreenShot(nCnt, Me.picMain.Width, Me.picMain.Height, Me.m_GrMain)
        If wk_grp IsNot Nothing Then
            Dim w, h As Integer
            If nWidth = 0 Then
                w = Me.picMain.Width
                h = Me.picMain.Height
            Else
                w = nWidth
                h = nWidth * Me.picMain.Height / Me.picMain.Width
            End If
            Dim nbp As Bitmap = New Bitmap(w, h, PixelFormat.Format32bppArgb)
            Dim gr As Graphics = Graphics.FromImage(nbp)
            ' Clearing to the back colour fills any area the drawn image leaves transparent.
            gr.Clear(Me.picMain.BackColor)
            gr.DrawImage(wk_grp, New System.Drawing.Rectangle(0, 0, w, h))
            gr.Dispose()
            wk_grp.Dispose()
            SaveImgFile(fileName, nbp)
            nbp.Dispose()

            Return fileName
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes ownership of nbp: it is disposed after saving and also on error, so callers must not
    ''' use it afterwards. With nbp Nothing, the current page is rendered at m_MainOrgSize. For
    ''' this, each figure's work area is switched to that size and then set back to picMain's client
    ''' size.
    ''' </summary>
    Public Sub SaveImgFile(ByVal fileName As String, ByVal nbp As Bitmap)
        If nbp Is Nothing Then
            For Each fig As CFigure In BoardSave.GetCurrentDrawings.FigBuf
                fig.m_WorkAreaCur = m_MainOrgSize
            Next
            Using picGr As Graphics = picMain.CreateGraphics
                nbp = BoardSave.MakeScreenShot(m_MainOrgSize.Width, m_MainOrgSize.Height, picGr, 9999)
            End Using
            For Each fig As CFigure In BoardSave.GetCurrentDrawings.FigBuf
                fig.m_WorkAreaCur = picMain.ClientSize
            Next
        End If
        ' GDI+ takes the name as given: the full path has this system's separators.
        fileName = Path.GetFullPath(fileName)
        Try
            ' The extension is compared in upper case. No extension saves as BMP, and an extension
            ' not listed here saves nothing, although the bitmap is still disposed.
            Select Case Path.GetExtension(fileName).ToUpper
                Case ""
                    nbp.Save(fileName, ImageFormat.Bmp)
                Case ".BMP"
                    nbp.Save(fileName, ImageFormat.Bmp)
                Case ".GIF"
                    nbp.Save(fileName, ImageFormat.Gif)
                Case ".JPG"
                    nbp.Save(fileName, ImageFormat.Jpeg)
                Case ".PNG"
                    nbp.Save(fileName, ImageFormat.Png)
            End Select
            nbp.Dispose()
        Catch ex As Exception
            ' The raw exception text is shown to the user.
            MessageBox.Show(ex.Message)
            If nbp IsNot Nothing Then
                nbp.Dispose()
            End If
        End Try
    End Sub

    Public Sub SaveImgFile(ByVal fileName As String)
        SaveImgFile(fileName, Nothing)
    End Sub


#Region "Save File Function"

#Region "Social Image"

#Region "SendToTwitter"
    ''' <summary>
    ''' If the user is not yet logged in, the PIN dialog must return OK before anything is posted.
    ''' In the logged-in branch, the ID from that dialog is also passed to the post form. In both
    ''' branches the snapshot is made at picMain's width and deleted once the post dialog closes.
    ''' </summary>
    Public Sub SendToTwitter()
        Dim b As Boolean
        Dim coPinDialog As New frmTwitterPin
        coPinDialog.myXML = New XMLStuff

        b = coPinDialog.AlreadyLoggedIn
        If b = False Then
            If coPinDialog.ShowDialog = DialogResult.OK Then
                Dim imgFile = SaveImgFileQuickPage(Me.picMain.Width, Me.picMain.Height)
                Dim fTwitter As New frmTwitter
                fTwitter.szImgFile = imgFile
                fTwitter.ShowDialog()
                If System.IO.File.Exists(imgFile) Then
                    System.IO.File.Delete(imgFile)
                End If
            End If
        Else
            Dim imgFile = SaveImgFileQuickPage(Me.picMain.Width, Me.picMain.Height)
            Dim fTwitter As New frmTwitter
            fTwitter.szImgFile = imgFile
            fTwitter.tWitterID = coPinDialog.tWitterID
            fTwitter.ShowDialog()

            If System.IO.File.Exists(imgFile) Then
                System.IO.File.Delete(imgFile)
            End If
        End If
    End Sub
#End Region

#Region "SendToFaceBook"

    Public Sub SendToFaceBook()
        Dim imgFile = SaveImgFileQuickPage(Me.picMain.Width, Me.picMain.Height)
        ' Static keeps the client between calls, so a login takes place only when there is no
        ' client yet or its SessionKey is empty.
        Static app As FacebookRestClient = Nothing

        Dim appKey As String = "YOUR_FACEBOOK_APP_ID"
        Dim appSecret As String = "YOUR_FACEBOOK_APP_SECRET"

        If app Is Nothing OrElse String.IsNullOrEmpty(app.SessionKey) Then
            app = New FacebookRestClient(appKey, appSecret)
            app.authCreateToken()

            Dim url As String = app.UserLogonURL(True, False, False)
            Dim fb As New frmFacebook
            Me.SetPopupCenter(fb)
            fb.szUrl = url

            If (fb.ShowDialog() = DialogResult.Cancel) Then
                app.authGetSession("")
                Exit Sub
            End If

            ' A session that cannot be obtained shows message 1068 and ends the share.
            If Not app.authGetSession("") Then
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1068))
                Exit Sub
            End If


            Dim pf As FacebookRestClient.FacebookProfile
            If Not app.usersGetInfo(app.CurrentUserID, pf) Then
                MsgBox("The profile for the current user could not be " & _
                       "retrieved. The returned error number was " & app.LastErrorNumber, MsgBoxStyle.Exclamation, "Facebook Sample Application")
                Exit Sub
            End If
        End If

        Dim ph2 As New FacebookRestClient.Photo()
        ' The snapshot is loaded into a Bitmap for the upload and disposed afterwards. Message
        ' 1072 is shown only when photosUpload returns True.
        Dim bp As Bitmap = New Bitmap(Path.GetFullPath(imgFile))
        Dim bRet As Boolean = True
        Try
            bRet = app.photosUpload(bp, ph2)
        Catch ex As Exception
            bRet = False
            MsgBox(ex.Message)
        End Try
        bp.Dispose()
        If bRet = True Then
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1072))
        End If

        If System.IO.File.Exists(imgFile) Then
            System.IO.File.Delete(imgFile)
        End If
    End Sub

#End Region

#End Region

#Region "SendToEmail"

    ''' <summary>
    ''' Empties a fixed work folder under the Personal folder and writes the export there: a JPEG of
    ''' the current page when bSelectFigure is set, otherwise a PDF of all pages. It then opens an
    ''' Outlook mail draft with that file attached. If a file in the folder cannot be deleted, a
    ''' message is shown and no mail is made.
    ''' </summary>
    Public Sub SendToEmail(ByVal bSelectFigure As Boolean)

        Dim buf As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\_PNF_WORKTEMP\SENDMAIL\"
        If Directory.Exists(buf) Then
            Try
                For Each fileNameD As String In Directory.GetFiles(buf)
                    File.Delete(fileNameD)
                Next
            Catch ex As Exception
                CBizCom.PNFMsgBox(ex.Message)
                Exit Sub
            End Try
        Else
            Directory.CreateDirectory(buf)
        End If

        Dim fileName As String = String.Empty
        If bSelectFigure Then
            fileName = buf + Now.ToString("yyyyMMdd_HHmmss") + ".jpg"
        Else
            fileName = buf + Now.ToString("yyyyMMdd_HHmmss") + ".pdf"
        End If

        SaveFileToPdf(fileName, bSelectFigure)

        System.Threading.Thread.Sleep(1000)

        Try
            Dim oApp As Microsoft.Office.Interop.Outlook.Application = Nothing
            ''すでにOutlookが起動している場合
            'Outlook.Applicationオブジェクトの取得
            Dim olks = System.Diagnostics.Process.GetProcessesByName("OUTLOOK")
            Dim nCount As Integer = olks.Length
            If nCount <> 0 Then
                'すでに起動しているOfficeアプリケーションの取得
                oApp = TryCast(System.Runtime.InteropServices.Marshal.
                                      GetActiveObject("Outlook.Application"),
                                  Microsoft.Office.Interop.Outlook.Application)
            Else
                Try
                    'Outlook.Applicationオブジェクトの作成
                    oApp = DirectCast(CreateObject("Outlook.Application"),
                                      Microsoft.Office.Interop.Outlook.Application)
                Catch ex As Exception
                    MsgBox(CBizCom.PSMGetString(1076) + vbCrLf + CBizCom.PSMGetString(1584))
                    Exit Sub
                End Try
            End If

            Dim miMail As Microsoft.Office.Interop.Outlook.MailItem
            miMail = oApp.CreateItem(Outlook.OlItemType.olMailItem)

            miMail.Subject = ""
            miMail.Body = ""

            miMail.To = ""

            Dim TargetFilePath As String = fileName

            Dim attachmentName As String = Path.GetFileName(TargetFilePath)
            Dim attPos As Integer = 0

            Dim attachments As Outlook.Attachments = miMail.Attachments
            Dim attachment As Outlook.Attachment

            ' The file is attached at position 1 only when the export file exists, so a failed
            ' export still opens a draft without an attachment.
            If (Not String.IsNullOrEmpty(TargetFilePath) AndAlso System.IO.File.Exists(TargetFilePath)) Then
                attachment = attachments.Add(TargetFilePath, Type.Missing, attPos + 1, attachmentName)
            End If

            miMail.Importance = Outlook.OlImportance.olImportanceLow
            ' Display(False) shows the draft non-modally, so this method returns while the user is
            ' still editing the mail.
            miMail.Display(False)

            oApp = Nothing
            miMail = Nothing
            attachment = Nothing
            attachments = Nothing

        Catch ex As Exception
            MsgBox(CBizCom.PSMGetString(1559) + vbCrLf + CBizCom.PSMGetString(1586))
        End Try

    End Sub

#End Region '"SendToEmail"

#Region "SaveFileDialogFunction"

    ''' <summary>
    ''' The bDropbox flag only sets OverwritePrompt. The extension is compared in upper case: PDF
    ''' exports all pages to one PDF, TIFF or TIF exports a multi-page TIFF, and any other extension
    ''' writes one image file per page.
    ''' </summary>
    Public Sub SaveFileDialogFunction(Optional ByVal bDropbox As Boolean = True)
        Me.saveFileDlg.Title = CBizCom.PSMGetString(1198)
        Me.saveFileDlg.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        Me.saveFileDlg.FileName = ""
        Me.saveFileDlg.OverwritePrompt = bDropbox
        Me.saveFileDlg.DefaultExt = "pdf"
        Me.saveFileDlg.Filter = "JPEG Format(*.jpg)|*.jpg|PNG Format(*.png)|*.png|GIF Format(*.gif)|*.gif|BMP Format(*.bmp)|*.bmp|TIFF Format(*.tiff;*.tif)|*.tiff;*.tif|Pdf(*.pdf)|*.pdf"
        Me.saveFileDlg.AddExtension = True
        If (Me.saveFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Dim ext = CUtil.GetFileExt(Me.saveFileDlg.FileName)
            If (ext.ToUpper = "PDF") Then
                SaveFileToPdf(Me.saveFileDlg.FileName, False)
            ElseIf (ext.ToUpper = "TIFF" Or ext.ToUpper = "TIF") Then
                SaveImgFileToTiff(Me.saveFileDlg.FileName)
            Else
                SaveImgFileAll(Me.saveFileDlg.FileName)
            End If
        End If
    End Sub
#End Region

#Region "SpaceKeySave"


    ''' <summary>
    ''' Passes the book name without its extension and always updates the window title.
    ''' </summary>
    Public Sub SaveFile(ByVal fileName As String, ByVal sbookName As String, Optional ByVal bDBSave As Boolean = True)
        SaveFileToPnf(fileName, Me.BoardSave, IO.Path.GetFileNameWithoutExtension(sbookName), True, bDBSave)
    End Sub

    ''' <summary>
    ''' The steps run in order: serialize with SaveDataBoard, write the object to DM.m_FileName,
    ''' then pack it with CompressionZip for "info" and then for "lol2". Progress is reported at 90
    ''' and 95 percent between these steps. The window title uses sbookName, or BoardSave.bookName
    ''' when sbookName is empty.
    ''' </summary>
    Public Sub SaveFileToPnf(ByVal fileName As String, ByVal CurBoard As CRedo, ByVal sbookName As String, ByVal bChangeTitle As Boolean, ByVal bDBSave As Boolean, Optional szZipFileName As String = "")
        If Me.frmMDI IsNot Nothing Then
            Me.frmMDI.LoadingProcessBarStart()
        End If
        If Not String.IsNullOrEmpty(sbookName) Then
            defaultName = sbookName
        Else
            defaultName = Me.BoardSave.bookName
        End If

        Dim DM As New DataModel_MintNote(Me, CurBoard, Me.picMain.Size, fileName)
        ' The two flags are always opposite: Not bDBSave and bDBSave.
        Dim obj = DM.SaveDataBoard(Not bDBSave, bDBSave)
        ' The model may change the file name, so all later steps use its value.
        fileName = DM.m_FileName
        Module1.SaveObjectToFile(obj, fileName, True)

        frmMDI.LoadProcessUpdate("90 %")
        CompressionZip(fileName, "info", CurBoard, Nothing, "")
        frmMDI.LoadProcessUpdate("95 %")
        CompressionZip(fileName, "lol2", CurBoard, Nothing, szZipFileName)
        If bChangeTitle Then
            frmMDI.SetTitleText(defaultName)
        End If

        If Me.frmMDI IsNot Nothing Then
            Me.frmMDI.LoadingProcessBarEnd(False)
        End If


        m_bModified = False

    End Sub

    Public Sub SaveFileToBroadcast(ByVal fileName As String, bDBUpdate As Boolean)
        If Me.frmMDI IsNot Nothing Then
            Me.frmMDI.LoadingProcessBarStart()
        End If

        ' A bare name with no folder is placed in the BroadCasts folder. Example: "lesson" becomes
        ' DEFAULT_PATH\BroadCasts\lesson.lol2.
        If String.IsNullOrEmpty(IO.Path.GetDirectoryName(fileName)) Then
            fileName = String.Format("{0}\{1}\{2}.lol2", CBizCom.DEFAULT_PATH, "BroadCasts", fileName)
        End If

        Dim Defalutname As String = IO.Path.GetFileNameWithoutExtension(fileName)

        ' m_szOPenFileName keeps the path as it was before the model may change it, and the
        ' database insert below uses that path.
        Me.m_szOPenFileName = fileName
        Dim DM As New DataModel_MintNote(Me, Me.BoardSave, Me.picMain.Size, fileName)
        Dim obj = DM.SaveDataBoard(True, True)

        fileName = DM.m_FileName

        Module1.SaveObjectToFile(obj, fileName, True)

        CompressionZip(fileName, "info", Me.BoardSave, Nothing, "")
        CompressionZip(fileName, "lol2", Me.BoardSave, Nothing, "")
        frmMDI.SetTitleText(Defalutname)

        Me.m_bModified = False


        If bDBUpdate Then
            Me.BoardSave.InsertModifiedFile(GetCurrentWorkSheet, Me.m_szOPenFileName)
        End If

        If Me.frmMDI IsNot Nothing Then
            Me.frmMDI.LoadingProcessBarEnd(False)
        End If
    End Sub

    ''' <summary>
    ''' Opens a book file. A ".lol" extension (compared case-sensitively) or a missing file is
    ''' ignored. A path that does not contain DEFAULT_PATH is resolved through
    ''' CheckFileNameInStored, and an empty result ends the call. Ink recognition is turned off
    ''' before loading. SetFileInfo returns the parsed object and sets infoFilePath, and both are
    ''' then passed to OpenPNF.
    ''' </summary>
    Public Sub SetPNF(ByVal fileName As String)

        If IO.Path.GetExtension(fileName).Equals(".lol") Then Exit Sub

        If Not System.IO.File.Exists(fileName) Then Exit Sub

        If fileName.IndexOf(CBizCom.DEFAULT_PATH) = -1 Then
            fileName = CheckFileNameInStored(fileName)
            If String.IsNullOrEmpty(fileName) Then
                Exit Sub
            End If
        End If

        If Me.m_bInkRec Then
            SetInkRecog(False)
        End If

        frmMDI.LoadingProcessBarStart()
        Dim obj
        Dim infoFilePath As String = String.Empty
        obj = SetFileInfo(fileName, infoFilePath)
        If obj Is Nothing Then
            Exit Sub
        End If
        OpenPNF(infoFilePath, obj)
    End Sub

    ''' <summary>
    ''' Clears the form and rebuilds BoardSave from obj. It then deletes the whole folder that holds
    ''' fileName and also DEFAULT_PATH\temp, so fileName must lie in a scratch folder. Errors during
    ''' this delete are only logged.
    ''' </summary>
    Public Sub OpenPNF(ByVal fileName As String, ByVal obj As System.Collections.IDictionary)
        AllClearObject()
        Dim DM As New DataModel_MintNote(Me, obj, fileName)


        BoardSave = DM.GetBoard

        BoardSave.m_WorkAreaCur = picMain.ClientSize
        SetPreviewImage(fileName)


        Try
            Dim cacheLolPath As String = Path.GetDirectoryName(fileName)
            If Directory.Exists(cacheLolPath) Then
                Directory.Delete(cacheLolPath, True)
            End If
            cacheLolPath = String.Format("{0}\temp", CBizCom.DEFAULT_PATH)
            If Directory.Exists(cacheLolPath) Then
                Directory.Delete(cacheLolPath, True)
            End If
        Catch ex As Exception
            Module1.ConsoleWriteLine("Open delete file error : {0}", ex.Message)
        End Try


        'オフセットのところへ移動させる。
        Dim offset As Integer = SqliteHelper.GetLastOpenPage(BoardSave.bookId)
        If (offset >= 0 AndAlso offset <= BoardSave.OffSet) Then
            Me.BoardSave.SetOffSet(offset)
        End If
        Me.AllBoardInkToFigure()
        Me.BoardSave.GetCurrentDrawings.AllMakeFigure()

        m_bModified = False
        Me.frmMDI.SetTitleText(Me.BoardSave.bookName)

        Dim worksheetsDt = SqliteHelper.SelectFileTableToBookID(BoardSave.bookId)
        If worksheetsDt IsNot Nothing Then
            For Each r As DataRow In worksheetsDt.Rows
                Dim worksheetid As String = r("WorkSheetID")
                '存在しないWorkSheetレコードは消することで壊れたデータを修復
                If (BoardSave.GetWorkSheetWithID(worksheetid) = -1) Then
                    SqliteHelper.DeleteFileTableByWorksheetID(worksheetid)
                End If
            Next
        End If

        ' DoTimeTravel and RefreshPreview run last, once the board, the page offset and the
        ' database rows are final.
        DoTimeTravel(BoardSave, True, False)

        RefreshPreview(True, True)

    End Sub


#End Region


#End Region

End Class
