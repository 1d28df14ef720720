' Rejoins a streaming session and sets which parts of the main window each kind of user may use.
' ReStart_NetWork reads the saved join data from frmGr.BoardSave through the GetCurrent*
' properties and picks a server port. It then posts a login request and branches on the "rtn"
' value in the reply. On "ok" it stores the code, cookie and share limit and queues Start_Network
' on the UI thread. On any other reply it shows a message and calls CheckClientInfoOpen, which
' reopens the client info window in the broadcast panel. MenuLockWithStreaming and
' MainMenuUIEnabled switch menus by user type, while the remaining members forward to socketClient
' or SqliteHelper, and UI work is sent to the form's thread whenever InvokeRequired is true.
Imports cMint
Imports BizCom
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.IsolatedStorage
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Net.Json
Imports System.ComponentModel
Imports System.Net

Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the server answers "ok"; the connection itself is then started later
    ''' by the queued Start_Network, so True means "login accepted", not "connected". The offline
    ''' argument is passed through to the login request, and the retry after an owner refusal calls
    ''' this method again with "Y".
    ''' </summary>
    Public Function ReStart_NetWork(Optional offline As String = "N") As Boolean
        LoadingProcessBarStart()
        Dim _sRtn As Boolean = True
        ' GetCurrentCode never returns Nothing, so the empty check below and the IndexOf calls
        ' later on m_sCode cannot hit a null string.
        m_sCode = GetCurrentCode
        Dim _message As ShowObvanorMsg_delegate
        Dim joinType As Integer
        Dim bookName, meetingID, meetingPwd, meetingName, cookie As String
        Dim bIsPaper As Boolean
        Dim sFilePath As String = GetCurrentFilePath

        Dim tables As DataTableCollection
        Dim ds As DataSet


        'meeting restart Exception
        If String.IsNullOrEmpty(m_sCode) Then
            ' With no stored join code, pending edits are saved and the broadcast book at the
            ' login target path is selected and opened before logging in. Invoke is synchronous,
            ' so the selection finishes before the open starts, in the same order as the direct
            ' calls.
            CheckModifySave()
            sFilePath = m_ObvanorLoginInfo.GetTargetPath()
            If String.IsNullOrEmpty(sFilePath) Then
                Console.Write("Restart_Network Open file error")
            Else
                If Me.InvokeRequired Then
                    Dim _dele As OpenBroadCastFileSelect_Delegate = AddressOf SelectBroadcastBook
                    Me.Invoke(_dele, sFilePath)
                    Dim _OpenDele As OpenBroadCastFileSelect_Delegate = AddressOf OpenBroadCastFileSelect
                    Me.Invoke(_OpenDele, sFilePath)
                Else
                    SelectBroadcastBook(sFilePath)
                    OpenBroadCastFileSelect(sFilePath)
                End If

            End If
        Else
            CheckModifySave()
        End If
        ' Read again after the branch above, so the login uses whatever join code is present once
        ' the broadcast book has been opened.
        m_sCode = GetCurrentCode

        meetingID = GetCurrentJoinID
        meetingPwd = GetCurrentJoinPwd
        meetingName = GetCurrentJoinName
        cookie = GetCurrentCookie
        joinType = GetCurrentJoinType
        bIsPaper = GetCurrentIsPaper

        bookName = frmGr.BoardSave.bookName
        Dim sStreamName = GetCurrentStreamName

        LoginDomain = frmGr.BoardSave.sStreamIP
        m_bStreamRestart = True
        LoadingProcessBarStart()

        ' Only 100 and 200 are used from here on: 0 becomes 100 and any other value, such as 5,
        ' becomes 200.
        If ((joinType <> 100) And (joinType <> 200)) Then
            If joinType = 0 Then
                joinType = 100
            Else
                joinType = 200
            End If
        End If

        If String.IsNullOrEmpty(sFilePath) Then
            sFilePath = frmGr.BoardSave.bookName
        End If
        ' A bare book name is expanded into the default broadcast folder. For example, "Lecture"
        ' becomes DEFAULT_PATH\BroadCasts\Lecture.lol2, while a path that already contains
        ' DEFAULT_PATH is used as it is.
        If sFilePath.Contains(CBizCom.DEFAULT_PATH) Then
            frmGr.m_szOPenFileName = sFilePath
        Else
            frmGr.m_szOPenFileName = String.Format("{0}\{1}\{2}.lol2", CBizCom.DEFAULT_PATH, "BroadCasts", sFilePath)
        End If
        ' The title is posted with BeginInvoke, so it may change after the login below has already
        ' started.
        If frmGr.InvokeRequired Then
            Dim _dele As SetTitle_Delegate = AddressOf SetTitleText
            Me.BeginInvoke(_dele, sFilePath)
        Else
            SetTitleText(sFilePath)
        End If

        bMakeWorkLeftPageNum = False
        bMakeWorkRightPageNum = False

        Dim re_result As String
        Dim dt As DataTable
        ds = Nothing
        tables = Nothing
        re_result = String.Empty
        ' Cleared here so the book counts as loaded only if the server reports FIN = "Y" or the
        ' upload in the "ok" branch succeeds.
        m_bStreamBookLoad = False
        Dim Streamname As String = ""
        ' The stream name is sent only for join type 100 on a local server; every other case logs
        ' in with an empty stream name.
        If IsLocalServer() And joinType = 100 Then
            Streamname = sStreamName
        Else
            Streamname = ""
        End If

        ' Picks the web port. Type 100 on a local server uses the private server port. A domain
        ' other than the live one takes the Port of the first row found for that IP in the local
        ' database, and if no row is found WebPort keeps its previous value. The live domain uses
        ' LiveWebPort.
        If joinType = 100 And IsLocalServer() Then
            WebPort = PrivateServerWebPort
        ElseIf GetLoginDomain(joinType) <> LiveDomain Then
            dt = SqliteHelper.SelectStreamOtherListByIP(GetLoginDomain(joinType))
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    WebPort = dt.Rows(0).Item("Port")
                End If
            End If
        ElseIf GetLoginDomain(joinType) = LiveDomain Then
            WebPort = LiveWebPort
        End If

        ' When a readable user image exists, the login goes out with the image and its reply is
        ' parsed straight into tables, which may be Nothing and is checked further down. Otherwise
        ' ReadyToWeb is used, and a reply that cannot be parsed ends the method here.
        If Not String.IsNullOrEmpty(m_sUserImgPath) AndAlso File.Exists(m_sUserImgPath) Then
            re_result = SendLoginInfoWithImg(String.Format("{3}://{0}:{1}/{2}", GetLoginDomain(joinType), WebPort, "mintWeb/api/login.php", HTTP_HTTPS),
                    m_sUserImgPath, meetingID, Uri.EscapeDataString(meetingName), Uri.EscapeDataString(Streamname), m_sCode, meetingPwd, cookie, GetDeviceVersion, 0, offline, Me)
            tables = Module_Network.XmlParseToLogin(re_result)
            LoadingProcessBarEnd(False)
        Else
            re_result = Module_Network.ReadyToWeb(meetingID, meetingName, "", Streamname, m_sCode, meetingPwd, cookie, _
                                    GetDeviceVersion, CBizCom.GetLocaleId(), offline, joinType)
            ds = CType(Module_Network.XmlParse(re_result), DataSet)
            LoadingProcessBarEnd(False)
            If ds Is Nothing Then
                ConsoleWriteLine("Login Error - meetinginfo error")

                Dim msg As String
                ' The message depends on whether the join code starts with "0"; this is tested
                ' with IndexOf rather than StartsWith.
                If m_sCode.IndexOf("0") = 0 Then
                    msg = CBizCom.PSMGetString(1600)
                Else
                    msg = CBizCom.PSMGetString(1255)
                End If
                Dim _dele As ShowObvanorMsg_delegate = AddressOf ShowObvanorMsgBox
                If Me.InvokeRequired Then
                    Me.BeginInvoke(_dele, msg)
                Else
                    ShowObvanorMsgBox(msg)
                End If

                CheckClientInfoOpen()
                Return False
            Else
                tables = ds.Tables
            End If
        End If

        ' If(re_result, "") keeps the log line from failing when the request returned Nothing.
        ConsoleWriteLine("Restart_Network query===={0}", If(re_result, "").Length)

        _message = AddressOf ShowObvanorMsgBox

        If tables Is Nothing Then
            If Me.InvokeRequired Then
                Me.BeginInvoke(_message, CBizCom.PSMGetString(1255))
            Else
                ShowObvanorMsgBox(CBizCom.PSMGetString(1255))
            End If
            CheckClientInfoOpen()
            Return False
        End If

        ' The "mint" table carries the outcome. Its first row is read without a row count check,
        ' so an empty table would throw here.
        dt = tables("mint")

        If Not dt Is Nothing Then
            Dim rtn As String = dt.Rows(0).Item("rtn")
            ' Error replies only show a message and then fall through to the common ending below,
            ' which logs rtn, reopens the client info window and returns False. An rtn value not
            ' listed here shows no message but takes the same ending.
            Select Case rtn
                Case "Err_NotEnoughParam"
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, CBizCom.PSMGetString(1355))
                    Else
                        ShowObvanorMsgBox(CBizCom.PSMGetString(1355))
                    End If
                Case "Err_CreateGrupTable"
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, CBizCom.PSMGetString(1355))
                    Else
                        ShowObvanorMsgBox(CBizCom.PSMGetString(1355))
                    End If
                Case "Err_CreateUsrCookie"
                    ConsoleWriteLine("Err_CreateUsrCookie")
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, CBizCom.PSMGetString(1355))
                    Else
                        ShowObvanorMsgBox(CBizCom.PSMGetString(1355))
                    End If
                Case "Err_FullUsrConnected"
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, CBizCom.PSMGetString(1390))
                    Else
                        ShowObvanorMsgBox(CBizCom.PSMGetString(1390))
                    End If
                Case "Err_NeedUsrCookie"
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, CBizCom.PSMGetString(1355))
                    Else
                        ShowObvanorMsgBox(CBizCom.PSMGetString(1355))
                    End If
                Case "Err_WrongUsrCookie"
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, CBizCom.PSMGetString(1355))
                    Else
                        ShowObvanorMsgBox(CBizCom.PSMGetString(1355))
                    End If
                Case "Err_NeedMeetingCode", "Err_WrongMeetingCode", "Err_NotFoundMeetingCodeActived"
                    Dim msg As String
                    If m_sCode.IndexOf("0") = 0 Then
                        msg = CBizCom.PSMGetString(1600)
                    Else
                        msg = CBizCom.PSMGetString(1357)
                    End If
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, msg)
                    Else
                        ShowObvanorMsgBox(msg)
                    End If
                Case "Err_OwnerNack"
                    ' "fin" and "FIN" in the "ok" branch are read through DataRow's column lookup,
                    ' which matches names without regard to case when no exact match exists. An
                    ' empty value is treated as "N".
                    Dim fin As String = ""
                    fin = dt.Rows(0).Item("fin")
                    If String.IsNullOrEmpty(fin) Then
                        fin = "N"
                    End If
                    If fin = "C" Then
                        ' "C" ends with a plain MsgBox shown on the calling thread, unlike the
                        ' other branches, which use the marshalled message delegate.
                        MsgBox(CBizCom.PSMGetString(1358))
                    Else
                        Dim bTryAgain As DialogResult
                        bTryAgain = ShowObvanorMsgBoxOkCancel(CBizCom.PSMGetString(1560))
                        If bTryAgain = Windows.Forms.DialogResult.OK Then
                            ' OK retries the whole restart with offline set to "Y". The retry's
                            ' own result is not passed on, because this call returns False either
                            ' way, and Cancel falls through to the common ending.
                            ReStart_NetWork("Y")
                            Return False
                        End If

                    End If
                Case "Err_WrongMeetingPw"
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, CBizCom.PSMGetString(1398))
                    Else
                        ShowObvanorMsgBox(CBizCom.PSMGetString(1398))
                    End If
                Case "Err_NeedUpdate"
                    Dim sUpdateMessage As String = dt.Rows(0).Item("msg")
                    If Me.InvokeRequired Then
                        ' Invoke is used here instead of BeginInvoke, so the update message is
                        ' shown before the update menu is selected.
                        Me.Invoke(_message, sUpdateMessage)
                        Me.Invoke(New MethodInvoker(AddressOf MainMenuStripControl1.SelectUpdateMenu))
                    Else
                        ShowObvanorMsgBox(sUpdateMessage)
                        MainMenuStripControl1.SelectUpdateMenu()
                    End If
                Case "Err_EmergencyMsg"
                    Dim sEmergencyMessage As String = dt.Rows(0).Item("msg")
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(_message, sEmergencyMessage)
                    Else
                        ShowObvanorMsgBox(sEmergencyMessage)
                    End If
                Case "ok"
                    m_sGroupPassWord = meetingPwd
                    ' The server may return a different code and cookie than the ones sent, so the
                    ' stored values are replaced. Integer.Parse throws if SharingLimit is not
                    ' numeric.
                    m_sCode = dt.Rows(0).Item("code").ToString
                    m_sCookie = dt.Rows(0).Item("cookie").ToString
                    Dim img As String = dt.Rows(0).Item("img").ToString
                    m_nShareLimit = Integer.Parse(dt.Rows(0).Item("SharingLimit"))
                    'Set LocalServerInfo
                    SetLocalServerInfo(tables("localSvrInfo"))

                    If dt.Rows(0).Item("FIN") IsNot Nothing Then
                        ConsoleWriteLine("_table.Rows(0)(FIN).ToString = {0}", dt.Rows(0).Item("FIN").ToString)
                        m_bStreamBookLoad = If(dt.Rows(0).Item("FIN").ToString = "Y", True, False)
                    End If
                    ConsoleWriteLine("Stream Book = {0}", bookName)
                    ' For type 100, a book the server does not report as loaded is uploaded from
                    ' the local file path set above, and success marks it loaded.
                    If joinType = 100 And Not m_bStreamBookLoad Then

                        If UploadFinalBook(frmGr.m_szOPenFileName) Then
                            m_bStreamBookLoad = True
                        End If
                    End If

                    ' The join data is saved with the normalized join type before the connection
                    ' is queued.
                    SavePrepareNetWork(meetingID, meetingName, meetingPwd, joinType, 0, bookName, bIsPaper, GetCurrentFilePath, m_sUserImgPath, Nothing, GetCurrentStreamName)

                    Dim _start As StartNetwork_Delegate = AddressOf Start_Network
                    ' BeginInvoke only queues Start_Network, even on the UI thread, so it runs
                    ' after this method has returned True.
                    Me.BeginInvoke(_start, meetingID, meetingPwd, m_sCode, joinType, meetingName, img, m_sUserImgPath)

                    Return True

            End Select

            ConsoleWriteLine(rtn)
        Else
            ConsoleWriteLine("Table Is Not data")
        End If

        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf CheckClientInfoOpen))
        Else
            CheckClientInfoOpen()

        End If

        LoadingProcessBarEnd(False)
        Return False


    End Function

    ''' <summary>
    ''' Does nothing unless a stream is connected and a socket client exists; the command byte is
    ''' passed unchanged to DisconnectWithThread.
    ''' </summary>
    Public Sub DisconnectStream(sockCmd As Byte)
        If m_bStreamConnect AndAlso socketClient IsNot Nothing Then
            socketClient.DisconnectWithThread(sockCmd)
        End If
    End Sub

    ''' <summary>
    ''' Every listed user type disables the main menu, view panel and work panel for its role. Only
    ''' type 3 keeps the book panel enabled, and it also turns off drag and drop on frmGr. Any other
    ''' user type changes nothing.
    ''' </summary>
    Public Sub MenuLockWithStreaming(ByVal nUserType As Integer)
        Select Case nUserType
            Case 3 'presenter
                BookPanelControl.UIEnabled(True)
                MainMenuUIEnabled(False, nUserType)
                ViewPanelControl1.UIEnabled(False, nUserType)
                WorkPanelControl1.UIEnabled(False, nUserType)

                frmGr.ChangeAllowDrop(False)

            Case 0
                BookPanelControl.UIEnabled(False)
                MainMenuUIEnabled(False, nUserType)
                ViewPanelControl1.UIEnabled(False, nUserType)
                WorkPanelControl1.UIEnabled(False, nUserType)
            Case 1, 2
                MainMenuUIEnabled(False, nUserType)
                BookPanelControl.UIEnabled(False)
                ViewPanelControl1.UIEnabled(False, nUserType)
                WorkPanelControl1.UIEnabled(False, nUserType)
        End Select
    End Sub

    ''' <summary>
    ''' When flag is True, nUsrType is ignored and every listed item is enabled, except that the
    ''' broadcast panel forces calibration, paste, import, cut and new note off. When flag is False,
    ''' the result depends on the user type, and a type other than 0 to 3 leaves the menus as they
    ''' are.
    ''' </summary>
    Public Sub MainMenuUIEnabled(ByVal flag As Boolean, ByVal nUsrType As Integer)
        If flag Then
            MainMenuStripControl1.NewBookMenu.IsEnabled = flag
            MainMenuStripControl1.OpenMenu.IsEnabled = flag
            MainMenuStripControl1.SaveAsMenu.IsEnabled = flag
            MainMenuStripControl1.SaveMenu.IsEnabled = flag

            MainMenuStripControl1.ExportToFileMenu.IsEnabled = flag

            MainMenuStripControl1.MainMenuEdit.IsEnabled = flag
            If nCurrentNotePanel = Select_Collection.BroadCast Then
                MainMenuStripControl1.PenCaribrationMenu.IsEnabled = False
                MainMenuStripControl1.NotePasteMenu.IsEnabled = False
                MainMenuStripControl1.ImportToFileMenu.IsEnabled = False
                MainMenuStripControl1.NoteCutMenu.IsEnabled = False

                MainMenuStripControl1.NewNoteMenu.IsEnabled = False

            Else
                MainMenuStripControl1.PenCaribrationMenu.IsEnabled = flag
                MainMenuStripControl1.ImportToFileMenu.IsEnabled = flag
                MainMenuStripControl1.NotePasteMenu.IsEnabled = flag
                MainMenuStripControl1.NoteCutMenu.IsEnabled = flag

                MainMenuStripControl1.NewNoteMenu.IsEnabled = flag
            End If
            MainMenuStripControl1.NoteCopyMenu.IsEnabled = flag

            MainMenuStripControl1.SearchviewMenu.IsEnabled = flag

            MainMenuStripControl1.btnHost.IsEnabled = flag
            MainMenuStripControl1.btnJoin.IsEnabled = flag

            MainMenuStripControl1.btnOnenoteLoading.IsEnabled = flag
            MainMenuStripControl1.btnOnenoteLoading1.IsEnabled = flag
            MainMenuStripControl1.btnOnenoteLoading2.IsEnabled = flag
            MainMenuStripControl1.btnOnenoteLoading3.IsEnabled = flag
            MainMenuStripControl1.btnOnenoteSync.IsEnabled = flag
            MainMenuStripControl1.btnDropboxSync.IsEnabled = flag
            MainMenuStripControl1.btnEvernoteSync.IsEnabled = flag

            MainMenuStripControl1.btnSearch.IsEnabled = flag
            MainMenuStripControl1.btnCaptureEmail.IsEnabled = flag
            MainMenuStripControl1.btnCaptureEmailBook.IsEnabled = flag
            MainMenuStripControl1.btnCaptureTwitter.IsEnabled = flag

            MainMenuStripControl1.SendBookToEmail.IsEnabled = flag
        Else
            Select Case nUsrType
                ' Type 0 keeps import, edit, pen calibration, new note, email and Twitter capture
                ' and sending the book by email; all file, copy, cut, paste, search, host, join
                ' and sync items are off.
                Case 0
                    MainMenuStripControl1.NewBookMenu.IsEnabled = False
                    MainMenuStripControl1.OpenMenu.IsEnabled = False
                    MainMenuStripControl1.SaveAsMenu.IsEnabled = False
                    MainMenuStripControl1.SaveMenu.IsEnabled = False

                    MainMenuStripControl1.ImportToFileMenu.IsEnabled = True

                    MainMenuStripControl1.ExportToFileMenu.IsEnabled = False

                    MainMenuStripControl1.MainMenuEdit.IsEnabled = True
                    MainMenuStripControl1.PenCaribrationMenu.IsEnabled = True

                    MainMenuStripControl1.NewNoteMenu.IsEnabled = True

                    MainMenuStripControl1.NoteCopyMenu.IsEnabled = False
                    MainMenuStripControl1.NoteCutMenu.IsEnabled = False
                    MainMenuStripControl1.NotePasteMenu.IsEnabled = False

                    MainMenuStripControl1.SearchviewMenu.IsEnabled = False

                    MainMenuStripControl1.btnHost.IsEnabled = False
                    MainMenuStripControl1.btnJoin.IsEnabled = False

                    MainMenuStripControl1.btnOnenoteLoading.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading1.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading2.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading3.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteSync.IsEnabled = False
                    MainMenuStripControl1.btnDropboxSync.IsEnabled = False
                    MainMenuStripControl1.btnEvernoteSync.IsEnabled = False

                    MainMenuStripControl1.btnSearch.IsEnabled = False
                    MainMenuStripControl1.btnCaptureEmail.IsEnabled = True
                    MainMenuStripControl1.btnCaptureEmailBook.IsEnabled = False
                    MainMenuStripControl1.btnCaptureTwitter.IsEnabled = True

                    MainMenuStripControl1.SendBookToEmail.IsEnabled = True
                Case 3
                    ' Type 3 reuses the enabled branch, so it gets the full menu, apart from the
                    ' items the broadcast panel forces off.
                    MainMenuUIEnabled(True, nUsrType)
                Case 2 'Read
                    ' Types 2 and 1 set the same items to the same values, except for the edit
                    ' menu: type 2 always enables it, while type 1 enables it only when
                    ' m_bStreamUnLock is set.
                    MainMenuStripControl1.NewBookMenu.IsEnabled = False
                    MainMenuStripControl1.btnCaptureEmail.IsEnabled = True
                    MainMenuStripControl1.btnCaptureEmailBook.IsEnabled = False
                    MainMenuStripControl1.btnCaptureTwitter.IsEnabled = False
                    MainMenuStripControl1.SendBookToEmail.IsEnabled = True

                    MainMenuStripControl1.OpenMenu.IsEnabled = False

                    MainMenuStripControl1.SaveAsMenu.IsEnabled = False
                    MainMenuStripControl1.SaveMenu.IsEnabled = False

                    MainMenuStripControl1.ImportToFileMenu.IsEnabled = False

                    MainMenuStripControl1.ExportToFileMenu.IsEnabled = False

                    MainMenuStripControl1.MainMenuEdit.IsEnabled = True
                    MainMenuStripControl1.PenCaribrationMenu.IsEnabled = False

                    MainMenuStripControl1.NewNoteMenu.IsEnabled = False

                    MainMenuStripControl1.NoteCopyMenu.IsEnabled = False
                    MainMenuStripControl1.NoteCutMenu.IsEnabled = False
                    MainMenuStripControl1.NotePasteMenu.IsEnabled = False

                    MainMenuStripControl1.SearchviewMenu.IsEnabled = False

                    MainMenuStripControl1.btnHost.IsEnabled = False
                    MainMenuStripControl1.btnJoin.IsEnabled = False

                    MainMenuStripControl1.btnOnenoteLoading.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading1.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading2.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading3.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteSync.IsEnabled = False
                    MainMenuStripControl1.btnDropboxSync.IsEnabled = False
                    MainMenuStripControl1.btnEvernoteSync.IsEnabled = False

                    MainMenuStripControl1.btnSearch.IsEnabled = False
                Case 1 'Read

                    MainMenuStripControl1.btnCaptureEmail.IsEnabled = True
                    MainMenuStripControl1.btnCaptureEmailBook.IsEnabled = False
                    MainMenuStripControl1.btnCaptureTwitter.IsEnabled = False
                    MainMenuStripControl1.NotePasteMenu.IsEnabled = False
                    MainMenuStripControl1.SendBookToEmail.IsEnabled = True

                    MainMenuStripControl1.NewBookMenu.IsEnabled = False
                    MainMenuStripControl1.OpenMenu.IsEnabled = False
                    MainMenuStripControl1.SaveAsMenu.IsEnabled = False
                    MainMenuStripControl1.SaveMenu.IsEnabled = False
                    MainMenuStripControl1.ImportToFileMenu.IsEnabled = False
                    MainMenuStripControl1.ExportToFileMenu.IsEnabled = False
                    ' The edit menu follows m_bStreamUnLock, so this method has to be called again
                    ' when that value changes for the menu to match.
                    If m_bStreamUnLock = False Then
                        MainMenuStripControl1.MainMenuEdit.IsEnabled = False
                    Else
                        MainMenuStripControl1.MainMenuEdit.IsEnabled = True
                    End If
                    MainMenuStripControl1.PenCaribrationMenu.IsEnabled = False
                    MainMenuStripControl1.NewNoteMenu.IsEnabled = False
                    MainMenuStripControl1.NoteCopyMenu.IsEnabled = False
                    MainMenuStripControl1.NoteCutMenu.IsEnabled = False
                    MainMenuStripControl1.SearchviewMenu.IsEnabled = False

                    MainMenuStripControl1.btnHost.IsEnabled = False
                    MainMenuStripControl1.btnJoin.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading1.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading2.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteLoading3.IsEnabled = False
                    MainMenuStripControl1.btnOnenoteSync.IsEnabled = False
                    MainMenuStripControl1.btnDropboxSync.IsEnabled = False
                    MainMenuStripControl1.btnEvernoteSync.IsEnabled = False
                    MainMenuStripControl1.btnSearch.IsEnabled = False

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Only acts while the DI panel is shown; it locks or unlocks the whole main menu, view panel
    ''' and work panel together.
    ''' </summary>
    Public Sub MenuLockWithImport(ByVal bFlag As Boolean)
        If nCurrentNotePanel = Select_Collection.DI Then
            MainMenuStripControl1.IsEnabled = bFlag
            ViewPanelControl1.UIEnabledByImport(bFlag)
            WorkPanelControl1.IsEnabled = bFlag
        End If
    End Sub

    ''' <summary>
    ''' Calls socketClient directly, with none of the connection or null checks that
    ''' DisconnectStream makes.
    ''' </summary>
    Public Sub SendDocResume()
        socketClient.SendDocReady()
    End Sub


    ''' <summary>
    ''' The cookie lookup in the local database is keyed by ID, code and join type together.
    ''' </summary>
    Public Function GetStreamingCookie(ByVal sID As String, ByVal sCode As String, ByVal nJoinType As Integer) As String
        Dim re As String = SqliteHelper.GetStreamingCookie(sID, sCode, nJoinType)



        Return re
    End Function

    ''' <summary>
    ''' Returns "" instead of Nothing, so callers can use string methods on the result; the other
    ''' properties below return the stored values as they are.
    ''' </summary>
    Public ReadOnly Property GetCurrentCode As String
        Get
            If Not frmGr.BoardSave.sJoinCode Is Nothing Then
                Return frmGr.BoardSave.sJoinCode
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property GetCurrentCookie As String
        Get
            Return frmGr.BoardSave.sJoinCookie
        End Get
    End Property

    Public ReadOnly Property GetCurrentJoinID As String
        Get
            Return frmGr.BoardSave.sJoinID
        End Get
    End Property

    Public ReadOnly Property GetCurrentJoinPwd As String
        Get
            Return frmGr.BoardSave.sJoinPwd
        End Get
    End Property

    Public ReadOnly Property GetCurrentJoinType As Integer
        Get
            Return frmGr.BoardSave.nJoinType
        End Get
    End Property

    Public ReadOnly Property GetCurrentJoinName As String
        Get
            Return frmGr.BoardSave.sJoinName
        End Get
    End Property
    Public ReadOnly Property GetCurrentStreamName As String
        Get
            Return frmGr.BoardSave.sStreamName
        End Get
    End Property

    Public ReadOnly Property GetCurrentFilePath As String
        Get
            Return frmGr.BoardSave.sJoinFilePath
        End Get
    End Property

    Public ReadOnly Property GetCurrentIsPaper As Boolean
        Get
            Return frmGr.BoardSave.bIsPaper
        End Get
    End Property

    ''' <summary>
    ''' Synchronous Invoke, so by the time this returns the client info window has already been
    ''' opened or closed. The broadcast panel opens it and any other panel closes it.
    ''' </summary>
    Public Sub CheckClientInfoOpen()
        If nCurrentNotePanel = Select_Collection.BroadCast Then
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf OpenClientInfo))
            Else
                OpenClientInfo()
            End If
        Else
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf CloseClientOnly))
            Else
                CloseClientOnly()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any existing client info window is closed first, so only one exists. m_sCode and
    ''' m_sGroupPassWord are reset from the saved join data, which replaces values the login in
    ''' ReStart_NetWork may have stored.
    ''' </summary>
    Public Sub OpenClientInfo()

        If Not m_clientInfoWindow Is Nothing Then
            m_clientInfoWindow.Close()
            m_clientInfoWindow = Nothing
        End If

        m_sCode = GetCurrentCode
        m_sGroupPassWord = GetCurrentJoinPwd
        m_clientInfoWindow = New ObvanorClientInfo
        m_clientInfoWindow.SetOwnerHandle(Me)
        m_clientInfoWindow.SetClientInfo(Nothing, GetCurrentJoinID, m_sUserImgPath, GetCurrentJoinName, GetCurrentJoinType, True, GetCurrentStreamName)
        SetOwner(Me, m_clientInfoWindow)
        m_clientInfoWindow.Show()

        ' Saves the join data again with the join type mapped 0 -> 100, 100 kept, and anything else
        ' -> 200, and with an empty book name.
        If GetCurrentJoinType = 0 Or GetCurrentJoinType = 100 Then
            SavePrepareNetWork(GetCurrentJoinID, GetCurrentJoinName, GetCurrentJoinPwd, 100, 0, "", GetCurrentIsPaper, GetCurrentFilePath, m_sUserImgPath, Nothing, GetCurrentStreamName)
        Else
            SavePrepareNetWork(GetCurrentJoinID, GetCurrentJoinName, GetCurrentJoinPwd, 200, 0, "", GetCurrentIsPaper, GetCurrentFilePath, m_sUserImgPath, Nothing, GetCurrentStreamName)
        End If
    End Sub

    ''' <summary>
    ''' Like SendDocResume, this forwards to socketClient without checking that it is set.
    ''' </summary>
    Public Sub SendDocReset()
        socketClient.SendDocReset()

    End Sub

End Class
