' Uploads locally stored books to Evernote, one note per book with each page attached as a JPEG
' image. SendNote picks a target notebook and collects its existing notes that carry a
' SourceApplication attribute. For each book named in EverSyncList, Openfile and OpenPNF extract
' the archive, load it into BoardSave and render every worksheet into ImgList. AddnoteResources
' then attaches those images, and the note either replaces the one GuidNoteExist finds for the
' book id or is uploaded as new. BoardSave and ImgList are overwritten per book, so Openfile must
' run before GuidNoteExist and AddnoteResources. Progress calls go through frmGr, so SendNote
' needs the constructor that takes the form.
Option Explicit On

Imports System.Threading
Imports EvernoteSDK
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports Evernote.EDAM.Type
Imports Evernote.EDAM.Limits
Imports ComponentAce.Compression.Archiver
Imports BizCom

Public Class EverNoteAPI
	''' <summary>
	''' Form that receives progress calls and performs zip extraction; it stays Nothing with the
	''' parameterless constructor.
	''' </summary>
	Private frmGr As frmGround
	''' <summary>
	''' Book loaded by OpenPNF for the current EverSyncList entry; the previous one is disposed each
	''' time a new book is opened.
	''' </summary>
	Private BoardSave As CRedo
	'**************************************
	' 保存する時に使う画像
	'**************************************
	Private ImgList As New Dictionary(Of String, System.IO.MemoryStream)
	''' <summary>
	''' Archive name read and rewritten by CompressionZip, where its lol2 part becomes miralix.
	''' </summary>
	Private m_bookname As String

	''' <summary>
	''' Loads the sync list from SQLite only when EverSyncList is empty, so entries already queued
	''' are kept.
	''' </summary>
	Sub New()
		If EverSyncList.Count = 0 Then
			'sqiteから持ってくる
			SqliteHelper.SelectEverSyncListDataTable()
		End If
	End Sub
	Sub New(ByVal _frmGr As frmGround)
		frmGr = _frmGr
		If EverSyncList.Count = 0 Then
			'sqiteから持ってくる
			SqliteHelper.SelectEverSyncListDataTable()
		End If
	End Sub

	''' <summary>
	''' Returns Nothing when the shared advanced session has no primary note store, for example
	''' before login.
	''' </summary>
	Public Function CreateNoteBook(ByVal noteBookName As String) As Evernote.EDAM.Type.Notebook
		Dim noteStore = EvernoteSDK.Advanced.ENSessionAdvanced.SharedSession.PrimaryNoteStore
		If noteStore Is Nothing Then
			Return Nothing
		End If
		Return CreateNoteBook(noteStore, noteBookName)
	End Function
	''' <summary>
	''' A user exception yields Nothing; a rate-limit system exception first shows message 1217 with
	''' the wait duration substituted for its placeholder.
	''' </summary>
	Private Function CreateNoteBook(ByVal noteStore As EvernoteSDK.Advanced.ENNoteStoreClient, ByVal noteBookName As String) As Evernote.EDAM.Type.Notebook
		Try
			Dim nb = New Evernote.EDAM.Type.Notebook()
			nb.Name = noteBookName
			Return noteStore.CreateNotebook(nb)
		Catch ex As Evernote.EDAM.Error.EDAMUserException
			Return Nothing
		Catch ex As Evernote.EDAM.Error.EDAMSystemException
			If ex.ErrorCode = Evernote.EDAM.Error.EDAMErrorCode.RATE_LIMIT_REACHED Then
				Dim szMsg As String = CBizCom.PSMGetString(1217).Replace("xxx", ex.RateLimitDuration.ToString)
				szMsg = CBizCom.PSMGetString(1217).Replace("XXX", ex.RateLimitDuration.ToString)
				MsgBoxx(szMsg, MsgBoxStyle.OkOnly, "")
			End If
			Return Nothing
		End Try
	End Function
	''' <summary>
	''' ノートブック
	''' </summary>
	''' <param name="myResultsList"></param>
	''' <param name="notebook_"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ENNoteList(myResultsList As List(Of ENSessionFindNotesResult), notebook_ As ENNotebook) As Dictionary(Of ENNote, ENNoteRef)
		' Downloads every found note in full and keeps only those whose SourceApplication is set,
		' keyed by the downloaded note and mapped to its reference so a replace upload can target
		' it later. Progress advances 1/count per note, e.g. 4 results step by 0.25; an empty list
		' skips the loop, so nothing is divided.
		Dim bChk As Boolean = False
		Dim cntResources, cntTotalResources, Cnt, cntCount As Integer
		Dim ProPos As Double
		Dim retSet As String = ""
		cntResources = 0
		cntTotalResources = 0
		Cnt = 0

		ProPos = myResultsList.Count

		Dim OutList As New Dictionary(Of ENNote, ENNoteRef)
		frmGr.UpdateFileCount(0, 0)
		For Each note As ENSessionFindNotesResult In myResultsList
			Dim oNote As ENNote = ENSession.SharedSession.DownloadNote(note.NoteRef)
			Console.WriteLine("oNote ={0} ", oNote.Title)
			Dim Edm As Evernote.EDAM.Type.Note = oNote.EdmNote()
			If Edm.Attributes.SourceApplication IsNot Nothing Then
				OutList.Add(oNote, note.NoteRef)
			End If
			frmGr.UpdateFileCount(2, 1 / ProPos)

		Next
		Return OutList
	End Function
	''' <summary>
	''' guidと名前で比較する
	''' </summary>
	''' <param name="noteList"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GuidNoteExist(ByVal noteList As Dictionary(Of ENNote, ENNoteRef)) As ENNoteRef
		' Returns the reference of the first note, in dictionary order, whose SourceApplication
		' contains bookId=<BoardSave.bookId>,type=miralix, else Nothing. Because ",type" follows
		' the id directly, id 1 does not match a note marked bookId=12,type=miralix.
		Dim bChk As Boolean = False
		Dim cntResources, cntTotalResources, Cnt, cntCount As Integer
		Dim ProPos As Double
		Dim sId As String = CStr(BoardSave.bookId)
		Dim retSet As String = ""
		cntResources = 0
		cntTotalResources = 0
		Cnt = 0

		ProPos = noteList.Count

		For Each oNote As ENNote In noteList.Keys
			Console.WriteLine("oNote ={0} ", oNote.Title)
			Dim Edm As Evernote.EDAM.Type.Note = oNote.EdmNote()
			'「bookId=」と「type=miralix」をはさんだ数値を比較
			If Edm.Attributes.SourceApplication IsNot Nothing AndAlso Edm.Attributes.SourceApplication.IndexOf("bookId=" & sId & ",type=miralix") <> -1 Then
				Return noteList(oNote)
			End If
			' Reached only for non-matching notes, because a match returns first.
			frmGr.UpdateFileCount(2, 1 / ProPos)
			Console.WriteLine("source App = {0}", Edm.Attributes.SourceApplication)
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Reads the whole file into a byte array sized to the file length.
	''' </summary>
	Private Function StreamFile(ByVal filename As String) As Byte()
		Dim FileStream As New FileStream(filename, FileMode.Open, FileAccess.Read)
		Dim btImg(FileStream.Length - 1) As Byte
		FileStream.Read(btImg, 0, FileStream.Length)
		FileStream.Close()
		Return btImg
	End Function
	''' <summary>
	''' 画像
	''' </summary>
	''' <param name="note"></param>
	''' <param name="nCount"></param>
	''' <remarks></remarks>
	Private Sub AddnoteResources(ByRef note As ENNote, ByVal nCount As Integer)
		' Attaches one image/jpg resource per worksheet, taking its bytes from ImgList by
		' worksheet id and titling it with the worksheet title. A worksheet with no entry in
		' ImgList, for example because its screenshot was Nothing, makes the lookup throw.
		frmGr.UpdateFileCount(4, 0)
		Dim cntResources As Double
		' Used for progress steps, e.g. 5 pages step by 0.2.
		cntResources = BoardSave.Cnt()

		For Each ws As CWorkSheet In BoardSave.WorkSheets
			Dim btImg() As Byte = ImgList(ws.workSheetId).ToArray()
			Dim md5 As New MD5CryptoServiceProvider
			Dim b() As Byte = md5.ComputeHash(btImg)
			Dim resource As New ENResource(btImg, "image/jpg", ws.title)
			note.Resources.Add(resource)
			frmGr.UpdateFileCount(4, 1 / cntResources)
		Next
		frmGr.UpdateFileCount(5, 0)
	End Sub
	''' <summary>
	''' Chooses the notebook, snapshots its existing notes once, then uploads each queued book in
	''' turn. A rate-limit error ends the whole run with a message; other system error codes end the
	''' method without further UI calls.
	''' </summary>
	Public Sub SendNote()
		Dim bRet As Boolean = EvernoteSyncSelect_RegLoad(True)
		' Retrieve the notebook that we want to add the note into.
		Dim myOneNotebook As ENNotebook = Nothing
		Dim curNoteBookGuid As String
		frmGr.EvernoteChangeUpLoadingAnimation()
		Try
			frmGr.EvernoteChangeLoadingMaxValue(CBizCom.PSMGetString(1192), EverSyncList.Count, EvernoteNewApi.g_EverNoteUsrName)
			''SqliteやINIからノートブックのGUIDで選択する
			curNoteBookGuid = SqliteHelper.SelectEverNoteTableByNoteBookGuid()
			myOneNotebook = Nothing
			For Each nTmp In ENSession.SharedSession.ListNotebooks()
				' A notebook matches when its GetHashCode text equals the value stored in SQLite.
				If nTmp.GetHashCode.ToString = curNoteBookGuid Then
					myOneNotebook = nTmp
					Exit For
				End If
			Next
			' Fallback order: stored notebook, then one named miralix in any case, then create
			' MiraLix and list again, then the first listed notebook.
			If myOneNotebook Is Nothing Then
				For Each nTmp In ENSession.SharedSession.ListNotebooks()
					If nTmp.Name.ToLower = "miralix" Then
						myOneNotebook = nTmp
						Exit For
					End If
				Next
				If myOneNotebook Is Nothing Then
					Dim mintBook As Evernote.EDAM.Type.Notebook = CreateNoteBook("MiraLix")
					If mintBook IsNot Nothing Then
						For Each nTmp In ENSession.SharedSession.ListNotebooks()
							If nTmp.Name.ToLower = "miralix" Then
								myOneNotebook = nTmp
								Exit For
							End If
						Next
					End If
					If myOneNotebook Is Nothing Then
						' Last resort; an empty notebook list throws here.
						myOneNotebook = ENSession.SharedSession.ListNotebooks()(0)
					End If
				End If
			End If
			'全データ
			Dim myResultsList As List(Of ENSessionFindNotesResult) = ENSession.SharedSession.FindNotes( _
				ENNoteSearch.NoteSearch(""), myOneNotebook, ENSession.SearchScope.All, ENSession.SortOrder.RecentlyUpdated, 500)
			Dim myNoteList = ENNoteList(myResultsList, myOneNotebook)

			Dim nDownCount = 0

			' Iterates over a snapshot of the list. Setting bEvernoteStop to 2 stops the loop
			' before the next book, while the current book still finishes.
			For Each Note As String In EverSyncList.ToArray()
				Console.WriteLine("SendNote bEvernoteStop={0}", EvernoteNewApi.bEvernoteStop)
				If (EvernoteNewApi.bEvernoteStop = 2) Then
					Exit For
				End If

				frmGr.ProcessMaximumValue(8)
				frmGr.UpdateBookName(Note)
				' Fills BoardSave and ImgList for this book; if extraction fails, BoardSave still
				' holds the previous book.
				Openfile(CBizCom.DEFAULT_PATH & "\" & CStr(Note))
				' Create the note object
				Dim szLastUpdateDate As String = String.Empty
				szLastUpdateDate = BoardSave.GetLastUpdateDate()
				Dim note1 As New EvernoteSDK.Advanced.ENNoteAdvanced
				Dim chNote = GuidNoteExist(myNoteList)
				If chNote Is Nothing Then
					' This attribute is the marker that GuidNoteExist looks for on later runs,
					' e.g. bookId=12,type=miralix,pageCnt=3,szLastUpdateDate=….
					note1.EdamAttributes("SourceApplication") = String.Format("bookId={0},type=miralix,pageCnt={1},szLastUpdateDate={2}", BoardSave.bookId.ToString, BoardSave.Cnt().ToString, szLastUpdateDate)
					note1.EdamAttributes("Source") = "eBeam Marker"
				Else
					note1.EdamAttributes("SourceApplication") = String.Format("bookId={0},type=miralix,pageCnt={1},szLastUpdateDate={2}", BoardSave.bookId.ToString, BoardSave.Cnt().ToString, szLastUpdateDate)
					note1.EdamAttributes("Source") = "eBeam Marker"
				End If

				note1.Title = BoardSave.bookName

				' The body is a single space; the pages travel only as image resources.
				note1.Content = ENNoteContent.NoteContentWithString(" ")
				AddnoteResources(note1, nDownCount)
				Try
					If chNote IsNot Nothing Then
						ENSession.SharedSession.UploadNote(note1, ENSession.UploadPolicy.Replace, myOneNotebook, chNote)
					Else

						ENSession.SharedSession.UploadNote(note1, myOneNotebook)
					End If
				Catch ex As Thrift.Transport.TTransportException
					' We generated a Thrift exception. Print the error to the console
					ConsoleWriteLine("createNote err - " & ex.Message)
					frmGr.UpdateBookName(String.Format("{0} - {1}", Note, CBizCom.PSMGetString(1145)))
					' Transport errors show a per-book status and pause one second; other errors
					' are only logged. Either way the loop continues with the next book.
					Thread.Sleep(1000)
				Catch ex As Exception
					' Something else went wrong
					ConsoleWriteLine("createNote err - " & ex.Message)
				End Try
				nDownCount += 1
				frmGr.UpdateFileCount(8, 0)
				frmGr.UpdateBookCount()
			Next
			Thread.Sleep(300)
			' Value 1 marks the run as finished for anything polling the flag.
			EvernoteNewApi.bEvernoteStop = 1
			frmGr.EvernoteLoadingProcessBarEnd(False)
		Catch ex As Evernote.EDAM.Error.EDAMSystemException
			If ex.ErrorCode = Evernote.EDAM.Error.EDAMErrorCode.RATE_LIMIT_REACHED Then
				EvernoteNewApi.bEvernoteStop = 1
				frmGr.EvernoteLoadingProcessBarEnd(False)
				Dim szMsg As String = CBizCom.PSMGetString(1217).Replace("xxx", ex.RateLimitDuration.ToString)
				szMsg = CBizCom.PSMGetString(1217).Replace("XXX", ex.RateLimitDuration.ToString)
				MsgBoxx(szMsg, MsgBoxStyle.OkOnly, "")
			End If
		End Try
	End Sub
	''' <summary>
	''' ExtractZip returns the extracted folder name in outpath, which is used as a prefix. The
	''' nested info.lol there is extracted in turn and deleted, and the book.lol beside it is then
	''' read as JSON and loaded.
	''' </summary>
	Private Sub Openfile(ByVal fileName As String)
		Dim outpath As String = String.Empty
		If frmGr.ExtractZip(fileName, outpath, True) Then
			Dim infofile As String
			' 展開に成功したら第2引数にファイルパスがはいる
			infofile = String.Format("{0}\{1}info.lol", Path.GetDirectoryName(fileName), outpath)
			If frmGr.ExtractZip(infofile, outpath, False) Then
				File.Delete(infofile)
				infofile = infofile.Replace("info.lol", "book.lol")
				Dim obj As Object = Module_File.GetJsonFromFile(infofile)
				frmGr.UpdateFileCount(1, 0)
				OpenPNF(infofile, obj)
			End If
		End If
	End Sub

	''' <summary>
	''' Disposes the previous board and clears ImgList before building the new board, so images
	''' never mix between books.
	''' </summary>
	Private Sub OpenPNF(ByVal fileName As String, ByVal obj As IDictionary)
		If BoardSave IsNot Nothing Then
			BoardSave.Dispose()
		End If
		ImgList.Clear()

		Dim dm As New DataModel_MintNote(frmGr, obj, fileName)
		BoardSave = dm.GetBoard()

		Dim cntPage As Integer = BoardSave.Cnt
		For Each ws As CWorkSheet In BoardSave.WorkSheets
			Dim img As System.Windows.Media.Imaging.BitmapImage = New System.Windows.Media.Imaging.BitmapImage()
			Dim ms As System.IO.MemoryStream = New MemoryStream()
			Dim dHeight As Double
			Dim dWidth As Double
			Dim iWidth As Integer = dWidth
			Dim iHeight As Integer = dHeight
			' iWidth and iHeight start at 0 and are passed with the calibration size; whatever
			' GetExportImageSize leaves in them becomes the screenshot size.
			GetExportImageSize(iWidth, iHeight, ws.calibrationRect.Size)
			dHeight = iHeight
			dWidth = iWidth
			Dim renderImg As System.Drawing.Bitmap = ws.GetCurrentDrawings.MakeScreenShot(dWidth, dHeight, frmGr.m_GrMain, True) '画像に保存
			If renderImg IsNot Nothing Then
				ResizeImage(renderImg, ms)
				' If two worksheets share an id, the first image is kept.
				If ImgList.ContainsKey(ws.workSheetId) = False Then
					ImgList.Add(ws.workSheetId, ms)
				End If
				renderImg.Dispose()
			End If
			frmGr.UpdateFileCount(1, 1 / cntPage)
		Next
		frmGr.UpdateFileCount(2, 0)
		' Removes the extracted folder through DeleteDirectory, which stops at DEFAULT_PATH.
		DeleteDirectory(Path.GetDirectoryName(fileName))
	End Sub

	''' <summary>
	''' Recurses toward DEFAULT_PATH first and deletes a folder only when the call for its parent
	''' returned True. For DEFAULT_PATH\a\b, the call for a reaches DEFAULT_PATH, gets True and
	''' deletes a, which also removes b. A missing folder returns False.
	''' </summary>
	Public Function DeleteDirectory(ByVal filePath As String) As Boolean
		If Path.GetFullPath(filePath).Equals(Path.GetFullPath(CBizCom.DEFAULT_PATH)) Then
			Return True
		End If
		If System.IO.Directory.Exists(filePath) Then
			If DeleteDirectory(Path.GetDirectoryName(filePath)) Then
				Try
					System.IO.Directory.Delete(filePath, True)
				Catch ex As Exception
					Console.WriteLine("DeleteDirectory filePath={0}", filePath)
				End Try
			End If
		Else
			Return False
		End If
	End Function
	''' <summary>
	''' ZIP圧縮
	''' </summary>
	''' <param name="fileName"></param>
	''' <remarks></remarks>
	Public Sub CompressionZip(ByVal fileName As String)
		' Packs only the files directly inside folder fileName, not its subfolders, into an
		' AES-128 archive named from m_bookname, then deletes the folder.
		Dim zip As New ComponentAce.Compression.ZipForge.ZipForge()

		Dim ErrFile As String = String.Empty
		Try
			zip.EncryptionAlgorithm = EncryptionAlgorithm.Aes128
			' The archive is named from the book file name, e.g. a.lol2 becomes a.miralix.
			zip.FileName = m_bookname.Replace("lol2", "miralix")

			zip.OpenArchive(FileMode.Create)

			zip.BaseDir = fileName
			Dim zippedfile As String
			For Each zippedfile In (System.IO.Directory.GetFiles(fileName))
				zip.AddFiles(zippedfile)
			Next

			zip.CloseArchive()
			System.IO.Directory.Delete(fileName, True)
		Catch e As ArchiverException
			zip.CloseArchive()
			If System.IO.File.Exists(ErrFile) = False Then
				CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047))
			Else
				CBizCom.PNFMsgBox(e.ToString())
			End If
		End Try
		' Runs even after an archive error, so m_bookname ends up naming the archive.
		m_bookname = m_bookname.Replace("lol2", "miralix")
	End Sub

	''' <summary>
	''' Stretches the whole bitmap to a fixed 768x1024, draws a black outline and writes JPEG into
	''' ms. The source bitmap is disposed here.
	''' </summary>
	Private Sub ResizeImage(ByVal bm As Bitmap, ByVal ms As MemoryStream)
		Dim nNewWidth As Integer = 768
		Dim nNewHeight As Integer = 1024
		Dim newImg As New Bitmap(nNewWidth, nNewHeight)
		Dim grPic As Graphics = Graphics.FromImage(newImg)
		grPic.InterpolationMode = Drawing2D.InterpolationMode.Low
		grPic.DrawImage(bm, _
			New Rectangle(0, 0, nNewWidth, nNewHeight), _
			New Rectangle(0, 0, bm.Width, bm.Height), GraphicsUnit.Pixel)
		' 767 and 1023 are the last pixel indexes, so the outline sits on the image edge.
		grPic.DrawRectangle(New Pen(Color.Black), 0, 0, 767, 1023)
		grPic.Dispose()
		bm.Dispose()
		newImg.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
		newImg.Dispose()
	End Sub


End Class
