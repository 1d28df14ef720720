' Part of the options dialog: it builds the paper-size choices for the combo boxes, saves the
' current settings to the registry, and handles the controls for proxy, OneNote, Evernote
' notebook, pen thickness and audio. The list builders wrap each choice in ComboBoxItems, and the
' two GetIndex overloads later find a stored value among those items. Most handlers update shared
' module-level settings first and then push them on, through SetAudio, SqliteHelper or
' frmGr.LoadOnenoteSendArrDB.
Imports System.IO
Imports System.Data.SQLite
Imports EvernoteSDK
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

    'Resolution spec enum

    'Resolution spec enum (Hi Power Mode)

    'Resolution spec enum (FLIP)

    Private Function GetDIPaperSizeListItems() As List(Of ComboBoxItems)
        ' The first entry always carries WorkAreaType.BoardH with localized string 1306, ahead of
        ' the fixed page sizes, so index 0 is the fallback GetIndex returns.
        Dim arrComboBoxItem As New List(Of ComboBoxItems)
        arrComboBoxItem.Add(New ComboBoxItems(CBizCom.PSMGetString(1306), Miralix.Module1.WorkAreaType.BoardH))
        arrComboBoxItem.Add(New ComboBoxItems(LetterString, Miralix.Module1.WorkAreaType.Letter))
        arrComboBoxItem.Add(New ComboBoxItems(A4String, Miralix.Module1.WorkAreaType.A4))
        arrComboBoxItem.Add(New ComboBoxItems(A5String, Miralix.Module1.WorkAreaType.A5))
        arrComboBoxItem.Add(New ComboBoxItems(B5String, Miralix.Module1.WorkAreaType.B5))
        arrComboBoxItem.Add(New ComboBoxItems(B6String, Miralix.Module1.WorkAreaType.B6))

        Return arrComboBoxItem
    End Function

    Private Function GetDIBoardHPaperSizeListItems() As List(Of ComboBoxItems)
        Dim arrComboBoxItem As New List(Of ComboBoxItems)
        ' Each entry uses the Integer constructor, so ItemIntValue holds the size and
        ' ItemStringValue stays Nothing; only the Integer overload of GetIndex can match these
        ' items.
        arrComboBoxItem.Add(New ComboBoxItems(CBizCom.PSMGetString(1306), Miralix.Module1.WorkAreaType.BoardH))
        arrComboBoxItem.Add(New ComboBoxItems(FT6X4String, Miralix.Module1.WorkAreaType.FT6X4))
        arrComboBoxItem.Add(New ComboBoxItems(FT6X5String, Miralix.Module1.WorkAreaType.FT6X5))
        arrComboBoxItem.Add(New ComboBoxItems(FT8X4String, Miralix.Module1.WorkAreaType.FT8X4))
        arrComboBoxItem.Add(New ComboBoxItems(FT8X5String, Miralix.Module1.WorkAreaType.FT8X5))
        arrComboBoxItem.Add(New ComboBoxItems(FLIP7X10String, Miralix.Module1.WorkAreaType.FLIP7X10))

        Return arrComboBoxItem
    End Function

    Private Function GetDIBoardVPaperSizeListItems() As List(Of ComboBoxItems)
        Dim arrComboBoxItem As New List(Of ComboBoxItems)
        arrComboBoxItem.Add(New ComboBoxItems(CBizCom.PSMGetString(1306), Miralix.Module1.WorkAreaType.BoardH))
        arrComboBoxItem.Add(New ComboBoxItems(FT3X5String, Miralix.Module1.WorkAreaType.FT3X5))
        arrComboBoxItem.Add(New ComboBoxItems(FT3X6String, Miralix.Module1.WorkAreaType.FT3X6))
        arrComboBoxItem.Add(New ComboBoxItems(FT4X6String, Miralix.Module1.WorkAreaType.FT4X6))

        Return arrComboBoxItem
    End Function

    ''' <summary>
    ''' Finds the first item whose string value equals sTargetValue and returns its position. If
    ''' nothing matches, or the box is empty, it returns 0, so an unknown stored value selects the
    ''' first entry.
    ''' </summary>
    Private Function GetIndex(ByVal sender As ComboBox, ByVal sTargetValue As String) As Integer
        For Each objItem As ComboBoxItems In sender.Items
            If objItem.ItemStringValue = sTargetValue Then
                Return sender.Items.IndexOf(objItem)
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Same search on ItemIntValue. For example, a stored FT6X5 in the DI board-horizontal list
    ''' gives 2, and a value not in the list gives 0.
    ''' </summary>
    Private Function GetIndex(ByVal sender As ComboBox, ByVal nTargetValue As Integer) As Integer
        For Each objItem As ComboBoxItems In sender.Items
            If (objItem.ItemIntValue = nTargetValue) Then
                Return sender.Items.IndexOf(objItem)
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Writes each current setting under its own named key, so the next run can read the same names
    ''' back. The DI paper size is cast to Integer before it is stored.
    ''' </summary>
    Private Sub WriteRegistry()

        SetRegistryKey("AttachQuality", sAttachQuality)
        SetRegistryKey("SMThick", nSMThick)
        SetRegistryKey("SPPosition", nSPPosition)
        SetRegistryKey("DefaultPaperSize", gDefaultWorkAreaTypeForSP)
        SetRegistryKey("BoardHPaperSize", gDefaultWorkAreaTypeForSM_H)
        SetRegistryKey("BoardVPaperSize", gDefaultWorkAreaTypeForSM_V)
        SetRegistryKey("DIPaperSize", CInt(nDIPaperSize))
        SetRegistryKey("DIBoardHPaperSize", gDefaultWorkAreaTypeForSM_DI_H)
        SetRegistryKey("DIBoardVPaperSize", nDIBoardVPaperSize)
        SetRegistryKey("DIAlert", bDIAlert)
        SetRegistryKey("DIDetectPage", bDINewPage)
        SetRegistryKey("DIDeleteMemory", bDIDeleteMemory)
        SetRegistryKey("ShowCursor", bShowCursor)
        SetRegistryKey("AllowMouseDrawWithPen", bAllowMouseDrawWithPen)
        SetRegistryKey("AutoSaveTime", nAutoSaveTime)

    End Sub

    ''' <summary>
    ''' Copies a directory tree recursively and creates each destination folder before anything is
    ''' written into it. Both filters are trimmed and applied again at every level, so a subfolder
    ''' is entered only if its name matches SourceDirectoryFilter. Nothing passed as a filter means
    ''' all entries.
    ''' </summary>
    Public Sub Copy(ByVal SourceDirectory As System.IO.DirectoryInfo, ByVal DestinationDirectory As System.IO.DirectoryInfo, ByVal SourceDirectoryFilter As String, ByVal SourceFileFilter As String, ByVal OverWrite As Boolean)
        Dim lstFileInfos As System.IO.FileInfo()
        If SourceFileFilter Is Nothing Then
            lstFileInfos = SourceDirectory.GetFiles
        Else
            lstFileInfos = SourceDirectory.GetFiles(SourceFileFilter.Trim)
        End If
        Dim lstDirectoryInfos As System.IO.DirectoryInfo()
        If SourceDirectoryFilter Is Nothing Then
            lstDirectoryInfos = SourceDirectory.GetDirectories
        Else
            lstDirectoryInfos = SourceDirectory.GetDirectories(SourceDirectoryFilter.Trim)
        End If
        If (Not DestinationDirectory.Exists) Then
            DestinationDirectory.Create()
        End If
        ' Subfolders are copied before the files at this level; CopyTo throws when a target exists
        ' and OverWrite is False.
        For Each objDirectoryInfo As System.IO.DirectoryInfo In lstDirectoryInfos
            Me.Copy(objDirectoryInfo, New System.IO.DirectoryInfo(DestinationDirectory.FullName & "\" & objDirectoryInfo.Name), SourceDirectoryFilter, SourceFileFilter, OverWrite)
        Next
        For Each objFileInfo As System.IO.FileInfo In lstFileInfos
            objFileInfo.CopyTo(DestinationDirectory.FullName & "\" & objFileInfo.Name, OverWrite)
        Next
    End Sub

    ''' <summary>
    ''' Refills the notebook combo from the Evernote API and preselects the notebook whose hash-code
    ''' text equals the value stored in SQLite. If no notebook matches, it falls back to the first
    ''' one.
    ''' </summary>
    Public Sub SetNotebookCombo()
        Dim NoteBookHashStr As String

        If Not cbNotebooklist Is Nothing Then
            cbNotebooklist.Items.Clear()
        End If

        notebooklist = EvernoteNewApi.ListNotebooks

        If Not notebooklist Is Nothing Then

            NoteBookHashStr = SqliteHelper.SelectEverNoteTableByNoteBookGuid

            For Each notebook As ENNotebook In notebooklist
                ' add a combobox drop-down item for every notebook
                cbNotebooklist.Items.Add(notebook.Name)
                Console.WriteLine("notebook.GetHashCode = {0}", notebook.GetHashCode.ToString)

                If Not String.IsNullOrEmpty(NoteBookHashStr) Then
                    ' If several notebooks match, each match moves the selection, so the last one
                    ' wins.
                    If notebook.GetHashCode.ToString.Equals(NoteBookHashStr) Then
                        cbNotebooklist.SelectedIndex = cbNotebooklist.Items.Count - 1
                    End If

                End If
            Next

            ' make sure that the first notebook is selected.
            If cbNotebooklist.Items.Count > 0 AndAlso cbNotebooklist.SelectedIndex = -1 Then
                cbNotebooklist.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub tbAudioVolume_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Maps the radio choice to a mode, 0 for beep and 1 otherwise, and applies it at once with the
    ''' current volume.
    ''' </summary>
    Private Sub VoiceRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If rbBeep.Checked = True Then
            bAudioMode = 0
        Else
            bAudioMode = 1
        End If

        SetAudio(bAudioMode, bAudioVolume)
    End Sub

    Private Sub btnOnenoteSrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnenoteSrc.Click
        Dim frmSFL As New frmSyncFileList(TOG_OPTION_ONENOTE_SRC_COLLCNT)
        frmSFL.ShowDialog()

        ' The collection count is read again after the modal list closes, so edits made in that
        ' dialog are picked up before frmGr reloads its send list.
        Me(3) = SqliteHelper.SelectOneNoteSrcCollectionCnt
        frmGr.LoadOnenoteSendArrDB()

    End Sub

    Private Sub rdoOneNoteSrcAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoOneNoteSrcAll.Click
        ' Marks every OneNote source collection with "OK", refreshes the local view, then reloads
        ' frmGr's list; the Select option below clears the same flag with "".
        SqliteHelper.UpdateOnenoteCollectionAll("OK")
        SetOnenoteSrcCollection()
        frmGr.LoadOnenoteSendArrDB()
    End Sub

    Private Sub rdoOneNoteSrcSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoOneNoteSrcSelect.Click
        SqliteHelper.UpdateOnenoteCollectionAll("")
        SetOnenoteSrcCollection()
        frmGr.LoadOnenoteSendArrDB()
    End Sub

    Private Sub cboOnenoteTarget_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOnenoteTarget.SelectionChangeCommitted

        Dim idx As Integer
        Dim data As Dictionary(Of String, String)
        Dim id As String

        ' The selected index is used directly as the position in OnenoteTargetList, so the combo
        ' items must be in the same order as that list.
        idx = cboOnenoteTarget.SelectedIndex
        data = OnenoteTargetList(idx)
        id = data("id")

        ' The id is saved to the database before the global changes and frmGr reloads, so the
        ' stored target and the in-memory one agree.
        SqliteHelper.UpdateOnenoteTargetNoteBookId(id, g_OneNoteUsrID)

        g_OneNoteNotebookId = id
        frmGr.LoadOnenoteSendArrDB()

    End Sub

    Private Sub btnFWUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFWUpdate.Click
        ' Sets the flag and closes with OK; the code that opened the dialog must read bFirmUpdate
        ' to start the update.
        bFirmUpdate = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnThick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThick1.Click
        ' A Tag of 1 marks the chosen thickness and 0 the other two; SetBtnThickByIdx then gets
        ' the matching 1-based index.
        Me.btnThick1.Tag = 1    ' thick1
        Me.btnThick2.Tag = 0    ' thick2
        Me.btnThick3.Tag = 0    ' thick3

        SetBtnThickByIdx(1)

    End Sub

    Private Sub btnThick2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThick2.Click
        Me.btnThick1.Tag = 0    ' thick1
        Me.btnThick2.Tag = 1    ' thick2
        Me.btnThick3.Tag = 0    ' thick3

        SetBtnThickByIdx(2)

    End Sub

    Private Sub btnThick3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThick3.Click
        Me.btnThick1.Tag = 0    ' thick1
        Me.btnThick2.Tag = 0    ' thick2
        Me.btnThick3.Tag = 1    ' thick3

        SetBtnThickByIdx(3)

    End Sub

    ''' <summary>
    ''' Turns all four proxy fields on or off together, following the proxy check box.
    ''' </summary>
    Public Sub ProxyUIOnOff(ByVal bFlag As Boolean)
        txtProxyUserName.Enabled = bFlag
        txtProxyPswd.Enabled = bFlag
        txtProxyIP.Enabled = bFlag
        txtProxyPort.Enabled = bFlag

    End Sub

    Private Sub chkProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxy.CheckedChanged
        If chkProxy.Checked = True Then
            ProxyUIOnOff(True)
        Else
            ProxyUIOnOff(False)
        End If

    End Sub

    'Set the TextBox to accept only up to five digits and control keys
    Private Sub txtProxyPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProxyPort.KeyPress
        With e
            ' The key is rejected unless it is a control key or the text with it inserted at the
            ' caret is still 1 to 5 digits. For example, typing a sixth digit after "80801" is
            ' blocked, while Backspace always passes.
            .Handled = (Not Char.IsControl(.KeyChar) AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(txtProxyPort.Text.Insert(txtProxyPort.SelectionStart, .KeyChar.ToString), "^(\d{1,5})$"))
        End With
    End Sub


    'Constrain the range of acceptable strings in the mast textbox
    Private Sub txtProxyPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProxyPort.TextChanged
        ' Keeps the last valid text across calls. Any change that is not 1 to 5 digits, pasted
        ' text or an empty box included, is rolled back to it; setting Text here raises this event
        ' again, and that inner call sees valid text.
        Static sText As String = ""
        If Not System.Text.RegularExpressions.Regex.IsMatch(txtProxyPort.Text, "^(\d{1,5})$") Then
            txtProxyPort.Text = sText
        End If
        sText = txtProxyPort.Text
    End Sub

    Private Sub tbAudioVolume_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbAudioVolume.KeyUp
        If e.KeyCode = Keys.Right Or e.KeyCode = Keys.Left Then
            ' Arrow keys change the track bar without a mouse-up, so this reuses the mouse handler
            ' to apply the new volume; that handler ignores its arguments, so Nothing is passed.
            tbAudioVolume_MouseUp(Nothing, Nothing)
        End If
    End Sub

    Private Sub tbAudioVolume_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbAudioVolume.MouseUp
        ConsoleWriteLine("tbAudioVolume.Value= {0}", tbAudioVolume.Value)

        ' The volume is applied only on release, not on every ValueChanged, with the current audio
        ' mode.
        bAudioVolume = tbAudioVolume.Value
        SetAudio(bAudioMode, bAudioVolume)
    End Sub

End Class
''' <summary>
''' Combo item with display text and either a string value or a WorkAreaType value. The constructor
''' used decides which value is set; the other keeps its default, Nothing or 0.
''' </summary>
Public Class ComboBoxItems
    Private m_sDisplay As String
    Private m_sValue As String
    Private m_nValue As WorkAreaType

    Public Sub New(ByVal sDisplay As String, ByVal sValue As String)
        m_sDisplay = sDisplay
        m_sValue = sValue
    End Sub

    Public Sub New(ByVal sDisplay As String, ByVal nValue As Integer)
        m_sDisplay = sDisplay
        ' Any Integer is accepted; CType does not check that it names a defined WorkAreaType
        ' member.
        m_nValue = CType(nValue, WorkAreaType)
    End Sub

    Public Property ItemDisplay() As String
        Get
            Return m_sDisplay
        End Get
        Set(ByVal value As String)
            m_sDisplay = value
        End Set
    End Property

    Public Property ItemStringValue() As String
        Get
            Return m_sValue
        End Get
        Set(ByVal value As String)
            m_sValue = value
        End Set
    End Property

    Public Property ItemIntValue() As Integer
        Get
            Return CInt(m_nValue)
        End Get
        Set(ByVal value As Integer)
            m_nValue = CType(value, WorkAreaType)
        End Set
    End Property
End Class
