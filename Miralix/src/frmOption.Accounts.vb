' Runs the cloud-account and general-settings side of the options dialog. It loads Evernote,
' Dropbox and OneNote sign-in state and sync choices into labels and radio buttons, handles
' sign-in and sign-out clicks, and commits every setting when OK is pressed. The sync choices live
' in m_iEversyncstate, m_iEverdatastate, m_iDropboxsyncstate and m_iOnenotesyncstate: the
' GetAccountWith methods fill them from stored settings, the radio handlers update them as the
' user clicks, and SetAccountProperty writes them back. btnOk_Click copies the other control
' values into shared settings variables, may move the save folder, calls WriteRegistry and closes
' with OK; Cancel or Escape closes without writing, and FormClosed then re-applies the original
' gesture values. Owner-drawn combo handlers render the items and size the drop-down width.
Imports EvernoteSDK
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports System.IO
Imports BizCom
Imports Spring.Rest.Client
Imports Spring.Social.Dropbox.Api
Imports Spring.Social.OAuth1
Imports System.Security.Cryptography
Imports Evernote.EDAM.Type
Imports CheckboxTreeview
Imports Evernote.EDAM.NoteStore
Imports Evernote.EDAM.Error
Imports OnenotePagesAPI.Net
Imports TalreLor

Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

#Region " Initialize "
    ''' <summary>
    ''' Writes the four sync-state fields back through the SetRegistry_ methods, so it must run
    ''' after the radio handlers have set them. If Evernote is signed in and a notebook is selected,
    ''' the hash code of the notebooklist entry at that index is passed to SqliteHelper as a string.
    ''' With no selection (index -1) nothing is stored, so notebooklist is never indexed with -1.
    ''' </summary>
    Public Sub SetAccountProperty()
        SetRegistry_Evernote(m_iEversyncstate)
        SetRegistry_EvernoteData(m_iEverdatastate)
        SetRegistry_Dropbox(m_iDropboxsyncstate)
        SetRegistry_Onenote(m_iOnenotesyncstate)

        If EvernoteNewApi.bEvernoteLogin Then
            If cbNotebooklist.SelectedIndex <> -1 Then
                SqliteHelper.UpdateEverNoteTableToNoteBookGuid(notebooklist(cbNotebooklist.SelectedIndex).GetHashCode.ToString)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Refreshes the OneNote tab in this order: sign-state label, stored sync state, and the user
    ''' labels from SqliteHelper. Then, only when signed in, it makes sure a target notebook id
    ''' exists, fills the target combo and selects the stored target.
    ''' </summary>
    Public Sub SetOnenoteCondition(ByVal bLoad As Boolean)
        Dim strUserEmail As String

        SetOnenoteLoginstate()
        GetAccountWithOnenote()

        strUserEmail = SqliteHelper.SelectOneNoteTableByUsrName
        Label_TextChange(lbOnenoteID, strUserEmail)
        Label_TextChange(lbOnenoteEmail, strUserEmail)
        If bOnenoteLogin Then
            Dim sAuthToken As Object
            sAuthToken = SqliteHelper.SelectOneNoteTableByauthtoken

            g_OneNoteNotebookId = SqliteHelper.SelectOneNoteTargetNoteBookId
            ' With no stored target, a notebook is created and the id is read back from the
            ' database. If it is still empty, no entry in the loop below matches, and the combo
            ' selection is left as it was.
            If g_OneNoteNotebookId = "" Then
                OnenoteAPI.CreateNoteBook(sAuthToken, "Obvanor Note")
                g_OneNoteNotebookId = SqliteHelper.SelectOneNoteTargetNoteBookId
            End If

            ' The combo is filled only while it is empty, so later refreshes reuse
            ' OnenoteTargetList without calling GetNotebooks again. Items are added in list order,
            ' which is what lets the counter below double as a combo index.
            If cboOnenoteTarget.Items.Count = 0 Then
                OnenoteTargetList = New ArrayList
                OnenoteAPI.GetNotebooks(sAuthToken, OnenoteTargetList)

                Dim v As Dictionary(Of String, String)

                For Each v In OnenoteTargetList
                    cboOnenoteTarget.Items.Add(v("name"))
                Next
            End If

            Dim i As Integer
            i = 0

            ' The counter i advances in step with the list, so the first entry whose "id" equals
            ' the stored id gives the combo index. For example, a match on the third entry gives
            ' SelectedIndex 2.
            For Each v As Dictionary(Of String, String) In OnenoteTargetList
                If v("id") = g_OneNoteNotebookId Then
                    cboOnenoteTarget.SelectedIndex = i
                    Exit For
                End If
                i += 1
            Next
        End If

        SetOnenoteSrcCollection()
    End Sub

    ''' <summary>
    ''' The source panel is shown only while signed in to OneNote. The stored count goes through the
    ''' form's default indexer at 3; the Dropbox and Evernote selection buttons use 1 and 2.
    ''' </summary>
    Public Sub SetOnenoteSrcCollection()
        PnlOnenote.Visible = bOnenoteLogin
        Me(3) = SqliteHelper.SelectOneNoteSrcCollectionCnt
        Dim sCollection As String

        sCollection = SqliteHelper.SelectOneNoteCollectionAll
        ' An empty stored value and the literal "NONE" both mean selective mode, so the select
        ' radio is checked and its panel shown. Any other value means all sources and hides that
        ' panel.
        If sCollection = "" Or sCollection = "NONE" Then
            rdoOneNoteSrcAll.Checked = False
            rdoOneNoteSrcSelect.Checked = True
            PnlOnenoteSrcSelect.Visible = True

        Else
            rdoOneNoteSrcAll.Checked = True
            rdoOneNoteSrcSelect.Checked = False
            PnlOnenoteSrcSelect.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' When bLoad is True the account labels are left untouched. Only a False call reads the e-mail
    ''' from the user table and shows it in both Dropbox labels.
    ''' </summary>
    Public Sub SetDropboxCondition(ByVal bLoad As Boolean)
        Dim strUserEmail As String

        SetDropboxLoginstate()
        GetAccountWithDropbox()

        If bLoad = False Then
            strUserEmail = SqliteHelper.SelectUserTableByEmail
            Label_TextChange(lbDropboxID, strUserEmail)
            Label_TextChange(lbDropboxEmail, strUserEmail)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the Dropbox version, except the name shown comes from
    ''' EvernoteNewApi.g_EverNoteUsrName and not from the database.
    ''' </summary>
    Public Sub SetEvernoteCondition(ByVal bLoad As Boolean)
        Dim strUserEmail As String

        SetEvernoteLoginstate()
        GetAccountWithEvernote()

        If bLoad = False Then
            strUserEmail = EvernoteNewApi.g_EverNoteUsrName
            Label_TextChange(lbEvernoteID, strUserEmail)
            Label_TextChange(lbEvernoteEmail, strUserEmail)
        End If
    End Sub
    ''' <summary>
    ''' The sign-in panel's visibility and the label text, one of two localized strings, both follow
    ''' the login flag. The notebook combo is rebuilt only while signed in.
    ''' </summary>
    Public Sub SetEvernoteLoginstate()
        Panel_VisibleChange(EvernoteLogingPanel, EvernoteNewApi.bEvernoteLogin)
        Label_TextChange(lbSignState, If(EvernoteNewApi.bEvernoteLogin, CBizCom.PSMGetString(1121), CBizCom.PSMGetString(1120)))

        If EvernoteNewApi.bEvernoteLogin = True Then
            SetNotebookCombo()
        End If
    End Sub
    Public Sub SetDropboxLoginstate()
        Panel_VisibleChange(DropboxLogingPanel, bDropboxLogin)
        Label_TextChange(lbDropboxSignState, If(bDropboxLogin, CBizCom.PSMGetString(1121), CBizCom.PSMGetString(1120)))
    End Sub

    ''' <summary>
    ''' OneNote has no sign-in panel to toggle, so only the label changes here.
    ''' </summary>
    Public Sub SetOnenoteLoginstate()
        Label_TextChange(lbOnenoteSignState, If(bOnenoteLogin, CBizCom.PSMGetString(1121), CBizCom.PSMGetString(1120)))
    End Sub
    ''' <summary>
    ''' Loads both stored Evernote choices: which notes to sync (first call) and what content to
    ''' send (second call).
    ''' </summary>
    Public Sub GetAccountWithEvernote()

        GetAccountWithEvernoteWithImage()
        GetAccountWithEvernoteWithData()

    End Sub
    Public Sub GetAccountWithEvernoteWithImage()
        ' A stored value of 0 means all notes; any other value is treated as selected notes and
        ' normalised to 1. Checking the radio also raises its CheckedChanged handler, which sets
        ' the same field and toggles ViewSelectCntPanel.
        If EvernoteSyncSelect_RegLoad(False) = 0 Then
            rbAllnote.Checked = True
            m_iEversyncstate = 0
        Else
            rbSelectnote.Checked = True
            m_iEversyncstate = 1
        End If
    End Sub
    Public Sub GetAccountWithEvernoteWithData()
        ' A stored value of 0 means image only, and any nonzero value means image and data.
        ' Checking rbImageandData raises its handler, which shows a message unless m_bLoad is
        ' True, so m_bLoad decides whether this load pops the message.
        If EvernoteSyncSelect_RegLoad(True) = 0 Then
            rbImageOnly.Checked = True
            m_iEverdatastate = 0
        Else
            rbImageandData.Checked = True
            m_iEverdatastate = 1
        End If
    End Sub
    Private Sub GetAccountWithDropbox()
        ' Same 0 or nonzero mapping for Dropbox; checking a radio also shows or hides
        ' ViewDropboxSelectCntPanel through its handler.
        If DropboxSyncSelect_RegLoad() = 0 Then
            rbDropboxAllnote.Checked = True
            m_iDropboxsyncstate = 0
        Else
            rbDropboxSelectnote.Checked = True
            m_iDropboxsyncstate = 1
        End If
    End Sub
    Private Sub GetAccountWithOnenote()
        ' OneNote has no radio pair here, so only the field is set, again with nonzero collapsed
        ' to 1.
        If OnenoteSyncSelect_RegLoad() = 0 Then
            m_iOnenotesyncstate = 0
        Else
            m_iOnenotesyncstate = 1
        End If
    End Sub
#End Region

#Region " Control Event "
    ''' <summary>
    ''' Commits the whole dialog. It may relocate the save folder, then copies every control value
    ''' into shared settings and persists them with WriteRegistry before closing with OK. Each
    ''' ComboBoxItems cast below assumes its list has a selected item.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click


        Dim di As DirectoryInfo
        ' The folder move runs only when the chosen folder joined with the fixed folder name
        ' differs from the current DEFAULT_PATH. When they are equal, the whole block is skipped.
        ' Open pages are saved and closed first, so the latest saved content is what gets copied.
        If CBizCom.DEFAULT_PATH.Equals(textSavePath.Text & lblDefaultFolderName.Text) = False Then
            If frmGr IsNot Nothing Then
                frmGr.CheckModifySave(True)
                frmGr.CloseAllPage(False)


            End If
            ' The new path is stored before the copy starts, and the outer Catch only logs. So the
            ' stored path remains changed even if a later step throws.
            SetRegistryKey("SavePath", textSavePath.Text)
            Dim objDirBefore As DirectoryInfo
            Dim objDirAfter As DirectoryInfo
            Try

                objDirBefore = New DirectoryInfo(CBizCom.DEFAULT_PATH)
                objDirAfter = New DirectoryInfo(textSavePath.Text & lblDefaultFolderName.Text)

                Copy(objDirBefore, objDirAfter, "*", "*", True)
                ' The database is closed after the copy and before the old folder is deleted,
                ' since an open database file would keep the delete from removing that folder.
                SqliteHelper.CloseDB()
                Try
                    ' A failed delete is only logged; the move still continues to the new
                    ' location.
                    Directory.Delete(objDirBefore.FullName, True)

                Catch ex As Exception
                    ConsoleWriteLine(ex.Message)
                End Try
                ' From here on DEFAULT_PATH names the new folder. The Cache, Push, AutoSave and
                ' WebCache subfolders are then set to exactly Directory plus Hidden, which
                ' replaces any other attributes they had.
                CBizCom.DEFAULT_PATH = objDirAfter.FullName
                Try
                    For Each di In objDirAfter.GetDirectories
                        If di.Name = "Cache" Or di.Name = "Push" Or di.Name = "AutoSave" Or di.Name = "WebCache" Then
                            di.Attributes = System.IO.FileAttributes.Directory Or System.IO.FileAttributes.Hidden
                        End If
                    Next
                Catch ex As Exception
                    ConsoleWriteLineErr("File Move Error={0}", ex.Message)
                End Try

                SqliteHelper.CreateDB(False)


                ' bRestart is set only when every step of the move got this far without an
                ' exception reaching the outer Catch.
                bRestart = True

            Catch ex As Exception
                ConsoleWriteLine(ex.Message)
            End Try

        End If


        ' The receive and draw handles are pointed back at frmGr on OK, just as btnCancel_Click
        ' does on Cancel.
        SetReciveHandle(frmGr.Handle)
        SetDrawHandle(frmGr.picMain.Handle)
        SetAccountProperty()

        ' The language is applied only when the selected entry differs from the current one, and
        ' bChangeLanguage tells later code whether it changed.
        If langArr(cboLang.SelectedIndex) <> GetLanguage() Then
            SetLocale(langArr(cboLang.SelectedIndex))
            bChangeLanguage = True
        Else
            bChangeLanguage = False
        End If

        sAttachQuality = CType(QualityList.SelectedItem, ComboBoxItems).ItemStringValue

        gDefaultWorkAreaTypeForSP = CType(DefaultPaperSizeList.SelectedItem, ComboBoxItems).ItemIntValue
        nSPPosition = If(rdoReceiverTop.Checked, StationPosition.TOP, StationPosition.DEFAULT)

        ' The buttons are checked in order, so if more than one has Tag 1 the last one wins. If
        ' none does, nSMThick keeps its previous value.
        If btnThick1.Tag = 1 Then
            nSMThick = 1
        End If
        If btnThick2.Tag = 1 Then
            nSMThick = 2
        End If
        If btnThick3.Tag = 1 Then
            nSMThick = 3
        End If
        gDefaultWorkAreaTypeForSM_H = CType(BoardHSizeList.SelectedItem, ComboBoxItems).ItemIntValue
        gDefaultWorkAreaTypeForSM_V = CType(BoardVSizeList.SelectedItem, ComboBoxItems).ItemIntValue

        ' Only spaces are stripped from the IP. Convert.ToInt32 throws on empty or non-numeric
        ' port text, and nothing in this method catches that.
        If chkProxy.Checked = True Then
            ProxyIP = txtProxyIP.Text
            ProxyIP = ProxyIP.Replace(" ", "")
            ProxyPort = Convert.ToInt32(Me.txtProxyPort.Text)
            ProxyUserName = Me.txtProxyUserName.Text
            ProxyUserPswd = Me.txtProxyPswd.Text
            ProxyUseOn = True
        Else
            ProxyUseOn = False
        End If

        ' These settings are fixed here whatever the controls show. bDIAlert ends up False even
        ' though it first reads the checkbox, and the checkbox is hidden.
        nDIPaperSize = WorkAreaType.AUTO
        gDefaultWorkAreaTypeForSM_DI_H = 0
        nDIBoardVPaperSize = 0

        bDIAlert = chkNewAlret.Checked
        bDINewPage = True
        chkNewAlret.Visible = False
        bDIAlert = False

        bAllowMouseDrawWithPen = chkAllowMouse.Checked
        bDIDeleteMemory = chkDelDevice.Checked

        ' Maps the list index to minutes: 0 gives 10, 1 gives 20 and 2 gives 30. Any other index,
        ' including -1 for no selection, gives 999.
        Select Case cboAutoSaveTime.SelectedIndex
            Case 0
                nAutoSaveTime = 10
            Case 1
                nAutoSaveTime = 20
            Case 2
                nAutoSaveTime = 30
            Case Else
                nAutoSaveTime = 999
        End Select

        bShowCursor = chkShowCursor.Checked

        ' Everything is persisted only after all the shared variables above are assigned. The
        ' station position and the main form's properties are applied afterwards.
        WriteRegistry()
        SetSPPosition(nSPPosition)
        frmMDI.SaveProperty()


        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' Cancel writes nothing and only restores the handles. The gesture rollback happens in
    ''' frmOption_FormClosed because DialogResult is Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        SetReciveHandle(frmGr.Handle)
        SetDrawHandle(frmGr.picMain.Handle)

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The browser starts at My Computer. Only an OK result changes the text box, so a cancelled
    ''' dialog keeps the current path.
    ''' </summary>
    Private Sub btnChangeSavePath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeSavePath.Click
        Dim fBrowser As New FolderBrowserDialog
        Dim drRslt As DialogResult

        fBrowser.Description = "Miralix"

        'Startup directory
        fBrowser.RootFolder = Environment.SpecialFolder.MyComputer

        drRslt = fBrowser.ShowDialog()

        If drRslt = DialogResult.OK Then
            textSavePath.Text = fBrowser.SelectedPath
        End If

    End Sub
    ''' <summary>
    ''' Puts a fixed subfolder under the user's Documents folder into the text box; nothing is saved
    ''' until OK.
    ''' </summary>
    Private Sub BtnDefaultPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        textSavePath.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\PNF\Miralix\SaveFile"
    End Sub

    ''' <summary>
    ''' Unlike the Evernote and Dropbox tile handlers, this one also reloads the OneNote state with
    ''' SetOnenoteCondition each time its tile or labels are clicked.
    ''' </summary>
    Private Sub picOnenoteLogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OnenotePanel.Click, lbOnenoteID.Click, lbOnenoteName.Click, picOnenoteLogo.Click
        EvernotePanel.BackColor = Color.Transparent
        OnenotePanel.BackColor = Color.FromArgb(255, 174, 173, 174)
        DropboxPanel.BackColor = Color.Transparent
        EvernoteListPanel.Visible = False
        DropboxListPanel.Visible = False
        OnenoteListPanel.Visible = True
        SetOnenoteCondition(False)
        OnenoteListPanel.BringToFront()
    End Sub

    Private Sub DropboxPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropboxPanel.Click, lbDropboxID.Click, lbDropboxName.Click, picDropboxlogo.Click
        EvernotePanel.BackColor = Color.Transparent
        OnenotePanel.BackColor = Color.Transparent
        DropboxPanel.BackColor = Color.FromArgb(255, 174, 173, 174)
        EvernoteListPanel.Visible = False
        OnenoteListPanel.Visible = False
        DropboxListPanel.Visible = True
    End Sub

    Private Sub lbDropboxSignState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbDropboxSignState.Click
        ' Ignored while bStartDrop is set. Signing out refreshes the labels and stored state here,
        ' while signing in only asks BookPanelControl to start the login.
        If bStartDrop Then Exit Sub

        If bDropboxLogin Then
            frmMDI.BookPanelControl.SyncDropbox(DropboxState.LogOut)
            SetDropboxLoginstate()
            SetRegistry_Dropbox(m_iDropboxsyncstate)
            Label_TextChange(lbDropboxID, "")
            Label_TextChange(lbDropboxEmail, "")
        Else

            frmMDI.BookPanelControl.SyncDropbox(DropboxState.LogIn)

        End If


    End Sub

    Private Sub EvernotePanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EvernotePanel.Click, lbEvernoteID.Click, lbEvernoteName.Click, picEvernotelogo.Click
        DropboxPanel.BackColor = Color.Transparent
        OnenotePanel.BackColor = Color.Transparent
        EvernotePanel.BackColor = Color.FromArgb(255, 174, 173, 174)
        EvernoteListPanel.Visible = True
        OnenoteListPanel.Visible = False
        DropboxListPanel.Visible = False
    End Sub

    Private Sub btSelectDropbox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSelectDropbox.Click
        Dim objfrmSyncFileList As frmSyncFileList

        ' The list form is opened with 1 for Dropbox (2 is used for Evernote below), and the
        ' resulting SyncList count is stored through the form's indexer once the modal dialog
        ' closes.
        objfrmSyncFileList = New frmSyncFileList(1)
        objfrmSyncFileList.ShowDialog()
        Me(1) = SyncList.Count
    End Sub

    Private Sub btSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSelect.Click
        Dim objfrmSyncFileList As frmSyncFileList
        objfrmSyncFileList = New frmSyncFileList(2)
        objfrmSyncFileList.ShowDialog()
        Me(2) = EverSyncList.Count
    End Sub

    Private Sub lbOnenoteSignState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbOnenoteSignState.Click
        ' Sign-out saves the pending send list before the OneNote table is deleted, clears the
        ' user globals, refreshes the tab and stops the background work last.
        If bOnenoteLogin Then
            frmGr.SaveOnenoteSendArrDB()
            SqliteHelper.DeleteOneNoteTable()
            bOnenoteLogin = False
            g_OneNoteUsrID = ""
            g_OneNoteUsrName = ""

            frmMDI.MainMenuStripControl1.OnenoteTooltip()
            SetOnenoteLoginstate()
            SetRegistry_Onenote(m_iOnenotesyncstate)
            Label_TextChange(lbOnenoteID, "")
            Label_TextChange(lbOnenoteEmail, "")
            SetOnenoteCondition(False)
            frmGr.ThreadOnenoteStop()
        Else
            ' Sign-in shows the connect dialog modally. On failure a message is shown and nothing
            ' else changes; on success the progress bar wraps the save, refresh, send-list load
            ' and book setup.
            Dim gfrmOneNote As New frmOneNote(frmMDI.MainMenuStripControl1)
            gfrmOneNote.ShowDialog()
            If gfrmOneNote.bConnectResult = False Then
                frmMDI.ShowObvanorMsgBox(CBizCom.PSMGetString(1255))
                Exit Sub
            End If
            frmMDI.LoadingProcessBarStart()
            frmMDI.MainMenuStripControl1.OnenoteTooltip()

            frmGr.CheckModifySave(True)

            SetOnenoteCondition(False)
            frmGr.LoadOnenoteSendArrDB()
            frmGr.SetOneNoteRunBook()
            frmMDI.LoadingProcessBarEnd(False)

        End If
    End Sub

    Private Sub lbSignState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbSignState.Click
        ' Sign-out ends the shared Evernote session and then refreshes the UI from the now-cleared
        ' login flag. Sign-in refreshes only if authentication left bEvernoteLogin True.
        If EvernoteNewApi.bEvernoteLogin Then
            ENSession.SharedSession.Unauthenticate()
            SetEvernoteLoginstate()
            SetRegistry_Evernote(m_iEversyncstate)
            SetRegistry_EvernoteData(m_iEverdatastate)
            Label_TextChange(lbEvernoteID, "")
            Label_TextChange(lbEvernoteEmail, "")
            frmMDI.MainMenuStripControl1.EvernoteTooltip()
        Else
            ENSession.SharedSession.AuthenticateToEvernote()

            If EvernoteNewApi.bEvernoteLogin = True Then
                SetEvernoteCondition(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the three controls between notebook-name entry and the notebook list, and the button
    ''' image shows which mode is active.
    ''' </summary>
    Private Sub btAddNotebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddNotebook.Click
        tbNoteBookName.Visible = Not (tbNoteBookName.Visible)
        btnCreatenote.Visible = Not (btnCreatenote.Visible)
        cbNotebooklist.Visible = Not (cbNotebooklist.Visible)

        If btnCreatenote.Visible Then
            btAddNotebook.BackgroundImage = My.Resources.e_l
        Else
            btAddNotebook.BackgroundImage = My.Resources.e_p
        End If

    End Sub

    Private Sub btnCreatenote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreatenote.Click

        ' Blank names are ignored. After creating the notebook, the same three toggles return to
        ' list mode and the combo is reloaded so the new notebook appears.
        If Not String.IsNullOrEmpty(tbNoteBookName.Text) Then
            Dim mEverNoteAPI = New EverNoteAPI
            mEverNoteAPI.CreateNoteBook(tbNoteBookName.Text)
            tbNoteBookName.Visible = Not (tbNoteBookName.Visible)
            btnCreatenote.Visible = Not (btnCreatenote.Visible)
            cbNotebooklist.Visible = Not (cbNotebooklist.Visible)

            SetNotebookCombo()
        End If
    End Sub
    Private Sub btnOCR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOCR.Click
        ' The OCR language download is offered only when m_bTextConvert equals CryptResult.USED;
        ' otherwise a message is shown. After the dialog, the button caption is refreshed from the
        ' possibly changed selection.
        If m_bTextConvert = CryptResult.USED Then
            Dim ir As PenRecognize.InputRecognition = New PenRecognize.InputRecognition(frmMDI, GetOCRSelectLanguage(), Application.ProductName)
            ir.Download_Dialog()

            ir.Dispose()
            Dim sLanguage As String = GetOCRSelectLanguage()
            btnOCR.Text = GetDisplayLanguage(sLanguage)
        Else
            frmMDI.ShowObvanorMsgBox(CBizCom.PSMGetString(1237))
        End If
    End Sub
    ''' <summary>
    ''' Off the UI thread, the call re-enters itself through Invoke, so the assignment always runs
    ''' on the control's thread. Label_TextChange below works the same way.
    ''' </summary>
    Public Sub Panel_VisibleChange(ByVal _control As Panel, ByVal bVisible As Boolean)
        If _control.InvokeRequired Then
            _control.Invoke(New Action(Sub() Panel_VisibleChange(_control, bVisible)))
        Else
            _control.Visible = bVisible
        End If
    End Sub
    Public Sub Label_TextChange(ByVal _control As Label, ByVal sChangeText As String)
        If _control.InvokeRequired Then
            _control.Invoke(New Action(Sub() Label_TextChange(_control, sChangeText)))
        Else
            _control.Text = sChangeText
        End If
    End Sub

    Private Sub rbAllnote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAllnote.CheckedChanged
        If rbAllnote.Checked Then
            ViewSelectCntPanel.Visible = False
            m_iEversyncstate = 0
        End If
    End Sub
    Private Sub rbSelectnote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSelectnote.CheckedChanged
        If rbSelectnote.Checked Then
            ViewSelectCntPanel.Visible = True
            m_iEversyncstate = 1
        End If
    End Sub
    Private Sub rbImageOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbImageOnly.CheckedChanged
        If rbImageOnly.Checked Then
            m_iEverdatastate = 0
        End If
    End Sub
    Private Sub rbImageandData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbImageandData.CheckedChanged
        If rbImageandData.Checked Then
            m_iEverdatastate = 1
            ' The warning is shown only for user clicks; during loading m_bLoad suppresses it.
            If m_bLoad = False Then
                MsgBox(CBizCom.PSMGetString(1214))
            End If
        End If
    End Sub
    Private Sub tbNoteBookName_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNoteBookName.VisibleChanged
        ' Clears the name every time the box is shown, so an abandoned entry does not reappear.
        If tbNoteBookName.Visible = True Then
            tbNoteBookName.Text = String.Empty
        End If
    End Sub
    Private Sub rbDropboxAllnote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDropboxAllnote.CheckedChanged
        If rbDropboxAllnote.Checked Then
            ViewDropboxSelectCntPanel.Visible = False
            m_iDropboxsyncstate = 0
        End If
    End Sub
    Private Sub rbDropboxSelectnote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDropboxSelectnote.CheckedChanged
        If rbDropboxSelectnote.Checked Then
            ViewDropboxSelectCntPanel.Visible = True
            m_iDropboxsyncstate = 1
        End If
    End Sub
#End Region

    Private Sub frmOption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape goes through the same path as the Cancel button.
        If e.KeyValue = Keys.Escape Then
            btnCancel_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub frmOption_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A Cancel result, from the Cancel button, Escape, or closing a modal form with the
        ' window's close box, re-applies the three original gesture values saved in the origin
        ' fields.
        If Me.DialogResult = DialogResult.Cancel Then

            Gesture_Regedit(HotKeyCode.CircleClockwise, originCircleClockwise)
            Gesture_Regedit(HotKeyCode.DoubleClick, originComboDoubleClick)
            Gesture_Regedit(HotKeyCode.CircleCounterClockwise, originCircleCounterClockwise)
        End If
    End Sub


    Private Sub ComboBox_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles cboLang.DrawItem, _
        ComboDoubleClick.DrawItem, ComboCircleCounterClockwise.DrawItem, ComboCircleClockwise.DrawItem
        ' Index -1 means there is no item to draw. Items equal to either of two localized language
        ' names get a separate font, and a focused item is drawn with highlight colours.
        If e.Index > -1 Then
            Dim sItemText As String = CType(sender, System.Windows.Forms.ComboBox).Items(e.Index).ToString()
            Dim f As Font = CType(CType(sender, System.Windows.Forms.ComboBox).Font.Clone(), Font)
            If sItemText.Equals(CBizCom.PSMGetString(1081)) Or sItemText.Equals(CBizCom.PSMGetString(1082)) Then
                '简体 & 香港繁体
                f = New Font("SimSun", f.Size, f.Style, GraphicsUnit.Pixel)
            End If
            If (e.State And System.Windows.Forms.DrawItemState.Focus) = 0 Then
                e.Graphics.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Window), e.Bounds)
                e.Graphics.DrawString(sItemText, f, New SolidBrush(System.Drawing.SystemColors.WindowText), e.Bounds)
            Else
                e.Graphics.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Highlight), e.Bounds)
                e.Graphics.DrawString(sItemText, f, New SolidBrush(System.Drawing.SystemColors.HighlightText), e.Bounds)
            End If
        End If

    End Sub

    Private Sub ComboBoxWithBinding_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles _
        QualityList.DrawItem, _
        ImportPaperSizeList.DrawItem, DefaultPaperSizeList.DrawItem, BoardHSizeList.DrawItem, _
        BoardVSizeList.DrawItem, ImportBoardHSizeList.DrawItem, ImportBoardVSizeList.DrawItem
        ' Draws ItemDisplay, not ToString. A disabled combo gets a dark gray background and
        ' WindowText at alpha 100, so its items look greyed out.
        If e.Index > -1 Then
            Dim sItemText As String = CType(CType(sender, System.Windows.Forms.ComboBox).Items(e.Index), ComboBoxItems).ItemDisplay
            Dim f As Font = CType(CType(sender, System.Windows.Forms.ComboBox).Font.Clone(), Font)
            If sItemText.Equals(CBizCom.PSMGetString(1081)) Or sItemText.Equals(CBizCom.PSMGetString(1082)) Then
                '简体
                f = New Font("SimSun", f.Size, f.Style, GraphicsUnit.Pixel)
            End If
            If (e.State And System.Windows.Forms.DrawItemState.Focus) = 0 Then
                If sender.Enabled Then
                    e.Graphics.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Window), e.Bounds)
                    e.Graphics.DrawString(sItemText, f, New SolidBrush(System.Drawing.SystemColors.WindowText), e.Bounds)
                Else
                    e.Graphics.FillRectangle(New SolidBrush(System.Drawing.Color.DarkGray), e.Bounds)
                    e.Graphics.DrawString(sItemText, f, New SolidBrush(System.Drawing.Color.FromArgb(100, System.Drawing.SystemColors.WindowText)), e.Bounds)
                End If
            Else
                e.Graphics.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Highlight), e.Bounds)
                e.Graphics.DrawString(sItemText, f, New SolidBrush(System.Drawing.SystemColors.HighlightText), e.Bounds)
            End If
        End If
    End Sub

    Private Sub Combo_DropDown(sender As Object, e As EventArgs) Handles cboLang.DropDown, _
        ComboDoubleClick.DropDown, ComboCircleCounterClockwise.DropDown, ComboCircleClockwise.DropDown
        ' Measures every item on a throwaway 1 by 1 bitmap and uses the widest as the drop-down
        ' width. The late-bound loop assumes all items are strings.
        Dim nMaxWidth As Integer = 0
        Dim nWidth As Integer
        Dim g As Graphics = Graphics.FromImage(New Bitmap(1, 1))

        For Each sStrItem As String In sender.Items
            '取得转换文字的长度
            nWidth = CInt(g.MeasureString(sStrItem, sender.Font).Width)
            If nMaxWidth < nWidth Then
                '将最长的字符长度设置到最长的字段
                nMaxWidth = nWidth
            End If
        Next

        '最后释放资源
        g.Dispose()
        sender.DropDownWidth = nMaxWidth

    End Sub

#Region "ObvanorBook Property"
    ''' <summary>
    ''' Each entry pairs display text with a value; the second entry's value is the string "Manual".
    ''' </summary>
    Private Function GetServerListItems() As List(Of ComboBoxItems)
        Dim items As New List(Of ComboBoxItems)
        items.Add(New ComboBoxItems("Obvanor Global", Module_Network.GlobalServerIP))
        items.Add(New ComboBoxItems(CBizCom.PSMGetString(1561), "Manual"))
        Return items
    End Function


    ''' <summary>
    ''' btnOk_Click stores the selected ItemStringValue, one of LOW, MEDIUM or HIGH, in
    ''' sAttachQuality.
    ''' </summary>
    Private Function GetQualityListItems() As List(Of ComboBoxItems)
        Dim items As New List(Of ComboBoxItems)
        items.Add(New ComboBoxItems("Low 640x960", "LOW"))
        items.Add(New ComboBoxItems("Medium 768x1024", "MEDIUM"))
        items.Add(New ComboBoxItems("High 1536x2048", "HIGH"))
        Return items
    End Function
    ''' <summary>
    ''' Values are WorkAreaType members, which btnOk_Click reads back as ItemIntValue for
    ''' gDefaultWorkAreaTypeForSP.
    ''' </summary>
    Private Function GetDefaultPaperSizeListItems() As List(Of ComboBoxItems)
        Dim items As New List(Of ComboBoxItems)

        items.Add(New ComboBoxItems(LetterString, WorkAreaType.LETTER))
        items.Add(New ComboBoxItems(A4String, WorkAreaType.A4))
        items.Add(New ComboBoxItems(A5String, WorkAreaType.A5))
        items.Add(New ComboBoxItems(B5String, WorkAreaType.B5))
        items.Add(New ComboBoxItems(B6String, WorkAreaType.B6))
        items.Add(New ComboBoxItems(CBizCom.PSMGetString(1196), WorkAreaType.FREE))

        Return items
    End Function
    ''' <summary>
    ''' Feeds BoardHSizeList, whose selection becomes gDefaultWorkAreaTypeForSM_H on OK.
    ''' </summary>
    Private Function GetBoardHPaperSizeListItems() As List(Of ComboBoxItems)
        Dim items As New List(Of ComboBoxItems)

        items.Add(New ComboBoxItems(FT6X4String, WorkAreaType.FT6X4))
        items.Add(New ComboBoxItems(FT6X5String, WorkAreaType.FT6X5))
        items.Add(New ComboBoxItems(FT8X4String, WorkAreaType.FT8X4))
        items.Add(New ComboBoxItems(FT8X5String, WorkAreaType.FT8X5))
        items.Add(New ComboBoxItems(Flip7X10String, WorkAreaType.FLIP7X10))
        items.Add(New ComboBoxItems(CBizCom.PSMGetString(1196), WorkAreaType.FREE))
        Return items
    End Function
    ''' <summary>
    ''' Feeds BoardVSizeList, whose selection becomes gDefaultWorkAreaTypeForSM_V on OK.
    ''' </summary>
    Private Function GetBoardVPaperSizeListItems() As List(Of ComboBoxItems)
        Dim items As New List(Of ComboBoxItems)

        items.Add(New ComboBoxItems(FT3X5String, WorkAreaType.FT3X5))
        items.Add(New ComboBoxItems(FT3X6String, WorkAreaType.FT3X6))
        items.Add(New ComboBoxItems(FT4X6String, WorkAreaType.FT4X6))
        items.Add(New ComboBoxItems(CBizCom.PSMGetString(1196), WorkAreaType.FREE))
        Return items
    End Function


#End Region

End Class
