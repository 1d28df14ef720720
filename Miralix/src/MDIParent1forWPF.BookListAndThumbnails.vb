' Routes requests from the rest of the program to the WPF child controls hosted on this form: the
' book panel (notebook, import and broadcast lists and their counts), the view panel (thumbnails
' and moved notes), the work panel's menu and drawing toolbars, and the main menu strip. Many
' wrappers marshal through the target control's Dispatcher, either with Invoke, which waits, or
' with BeginInvoke, which only queues. The form also runs toast and attention windows, the
' full-screen toggle and a connect timeout. Pen connection shares the bConnectObvanor and
' bPenConnect flags. ConnectObvanor or ConnectObvanorWithPort shows the search form and starts
' ConnectPen on a worker thread. DeviceConnectSuccess, DeviceConnectFail or the timer's Elapsed
' handler then settle the UI.
Imports TalreLor
Imports BizCom
Imports OfficeMan

Imports System.Web
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports PNFType
Imports System.Net.Json
Imports System.Drawing.Text
Imports ReactiveOAuth
Imports Twitterizer
Imports System.Drawing.Printing
Imports Microsoft.Win32

Imports System.Runtime.InteropServices

Imports Evernote.EDAM.NoteStore
Imports Evernote.EDAM.UserStore
Imports Evernote.EDAM.Error
Imports Evernote.EDAM.Type

Imports System.Security.Cryptography
Imports System.Windows.Media.Imaging
Imports ZipForge

Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

#Region "ViewController"
    Public Sub AddThumbnailLoading(ByVal nIndex As Integer)
        ViewPanelControl1.ThumnailsListControl1.LoadingImageAdd(nIndex)
    End Sub

    ''' <summary>
    ''' Clears the selection in whichever list nCurrentNotePanel points to, then makes currentPanel
    ''' current and updates the view icon. Passing the panel that is already current does nothing,
    ''' including no icon update. For example, moving from DI to 0 deselects ImportFileList,
    ''' re-enables the main menu, and stores 0.
    ''' </summary>
    Public Sub UnSelectedNoteBook(ByVal currentPanel As Integer)
        If currentPanel = nCurrentNotePanel Then
            Exit Sub
        End If

        Select Case nCurrentNotePanel
            Case Select_Collection.Collection
                BookPanelControl.NoteBookListView.UnSelectedItem()
                If currentPanel = 1 Then
                    Exit Select
                End If
            Case Select_Collection.BroadCast
                BookPanelControl.BroadCastList.UnSelectedItem()
                If currentPanel = 1 Then
                    Exit Select
                End If

            Case Select_Collection.DI
                BookPanelControl.ImportFileList.UnSelectedItem()
                ' Only leaving the DI panel turns the main menu back on.
                MainMenuStripControl1.Set_MenuEnabled(True)
        End Select

        nCurrentNotePanel = currentPanel
        SetViewIcon(currentPanel)
    End Sub

    ''' <summary>
    ''' Returns whatever Contents_NewFile produces, with bSilent passed through. The notebook count
    ''' is refreshed afterwards so it includes the new file.
    ''' </summary>
    Public Function NewFileSelect(Optional ByVal bSilent As Boolean = False) As String
        Dim sNewCollection As String = BookPanelControl.NoteBookListView.Contents_NewFile(bSilent)
        RefreshNotebookCount()
        Return sNewCollection
    End Function
    ''' <summary>
    ''' After the file is selected in the notebook list, panel 0 becomes current, which deselects
    ''' any import or broadcast item that was active.
    ''' </summary>
    Public Sub OpenFileSelect(ByVal filePath As String)
        BookPanelControl.NoteBookListView.OpenFileSelect(filePath)
        UnSelectedNoteBook(0)
    End Sub


    ''' <summary>
    ''' This and the refresh methods below pair each list update with the count refresh for the same
    ''' list, so the shown totals follow the list.
    ''' </summary>
    Public Sub AddFileViewItem(ByVal filePath As String, ByVal displayName As String)
        BookPanelControl.NoteBookListView.DoAddFileViewItem(filePath, displayName)
        RefreshNotebookCount()
    End Sub
    Public Sub BookRefresh()
        BookPanelControl.NoteBookListView.BookRefresh()
        RefreshNotebookCount()
    End Sub

    Public Sub BookRefresh_DI(ByVal bSelect As Boolean, ByVal sNoteBook As String)
        BookPanelControl.DIBookRefresh(bSelect, sNoteBook)
        RefreshImportCount()
    End Sub

    Public Sub BookRefresh_BroadCasts(ByVal bSelect As Boolean, ByVal sNoteBook As String)
        BookPanelControl.BroadCastsBookRefresh(bSelect, sNoteBook)
        RefreshBroadcastCount()
    End Sub

    ''' <summary>
    ''' Besides refreshing the whole book panel, this empties SyncList and EverSyncList.
    ''' </summary>
    Public Sub RefreshFileTree()
        BookPanelControl.Refresh()

        SyncList.Clear()
        EverSyncList.Clear()
    End Sub

    ''' <summary>
    ''' Previews are skipped while m_bStreamConnect and m_bFirst are both True. `And` evaluates both
    ''' operands.
    ''' </summary>
    Public Sub RefreshPreview()

        If (m_bStreamConnect And m_bFirst = True) Then
            Return
        End If

        ' Invoke at Input priority waits until RefreshPreviewThumbnails has run on the view
        ' panel's UI thread.
        ViewPanelControl1.Dispatcher.Invoke(Windows.Threading.DispatcherPriority.Input, New Action(AddressOf RefreshPreviewThumbnails))
    End Sub
    ''' <summary>
    ''' Refreshes one board's thumbnail with the same stream guard. It calls the thumbnail control
    ''' directly, with no Dispatcher, so it runs on the caller's thread.
    ''' </summary>
    Public Sub RefreshPreview(ByVal boardIdx As Integer, Optional ByVal bSelect As Boolean = True)

        If (m_bStreamConnect And m_bFirst = True) Then
            Return
        End If

        ' During an import with the DI panel current, the import thumbnail list is updated instead
        ' of the normal one.
        If (bImporting = True And nCurrentNotePanel = Select_Collection.DI) Then
            ViewPanelControl1.ThumnailsListControl1.ThumbnailsImageChangeDI(boardIdx, bSelect) 'Set Selected page of Thumbnails in ImportThumbnails 
            Exit Sub
        End If

        ViewPanelControl1.ThumnailsListControl1.ThumbnailsImageChange(boardIdx, bSelect, False) 'Set Selected page of Thumbnails
    End Sub

    ''' <summary>
    ''' Appends a thumbnail for boardIdx, subject to the same stream guard as RefreshPreview.
    ''' </summary>
    Public Sub RefreshAddPreview(ByVal boardIdx As Integer)

        If (m_bStreamConnect And m_bFirst = True) Then
            Return
        End If

        ViewPanelControl1.ThumnailsListControl1.AddThumbnail(boardIdx)
    End Sub

    Public Sub ThumbnailsListClear()
        ViewPanelControl1.ThumnailsListControl1.ThumbnailsListClear()

    End Sub

    Public Sub ThumbnailRemoveAt(ByVal nOffset As Integer)
        ViewPanelControl1.ThumnailsListControl1.RemoveAt(nOffset)
    End Sub

    ''' <summary>
    ''' Selection goes through a synchronous Invoke, so the caller resumes only once SelectOnly has
    ''' run on the UI thread.
    ''' </summary>
    Public Sub SelectThumbnail(ByVal nIndex As Integer)
        ViewPanelControl1.ThumnailsListControl1.Dispatcher.Invoke(New Action(Sub()
                                                                                 ViewPanelControl1.ThumnailsListControl1.SelectOnly(nIndex)
                                                                             End Sub))
    End Sub

    ''' <summary>
    ''' Recomputes all three counts: notebooks, imports and broadcasts.
    ''' </summary>
    Public Sub RefreshAllCount()
        RefreshNotebookCount()
        RefreshImportCount()
        RefreshBroadcastCount()
    End Sub

    Public Sub RefreshNotebookCount()
        BookPanelControl.SetNoteBookFileCount()
    End Sub

    Public Sub RefreshImportCount()
        BookPanelControl.SetImportFileCount()
    End Sub

    Public Sub RefreshBroadcastCount()
        BookPanelControl.SetBroadcastFileCount()
    End Sub

    Public Sub Additem_MoveNote(ByVal fullName As String)
        ViewPanelControl1.Additem_MoveNote(fullName)
    End Sub

    Public Sub Delitem_MoveNote(fullName As String)
        ViewPanelControl1.Delitem_MoveNote(fullName)
    End Sub
    Public Sub RefreshMoveNote()
        ViewPanelControl1.RefreshMoveNote()
    End Sub
    ''' <summary>
    ''' Runs CheckModifySave(True), then closes every open page, then selects the book. The check
    ''' therefore runs while the current pages are still open.
    ''' </summary>
    Public Sub OpenMoveNote(ByVal fullName As String)
        frmGr.CheckModifySave(True)
        frmGr.CloseAllPage()
        SelectBook(fullName)
    End Sub
    Public Sub MoveNote(ByVal notePath As String)
        ViewPanelControl1.MoveNote(notePath)
    End Sub


    ''' <summary>
    ''' frmGr.GetOffSet is called before the view item is selected. Its value stays in a local.
    ''' </summary>
    Public Sub SelectedViewItem(ByVal nIndex As Integer)
        Dim nCurrentBoardIndex As Integer = frmGr.GetOffSet()
        ViewPanelControl1.SelectedViewItem(nIndex)

    End Sub


    ''' <summary>
    ''' The panel number is written straight to the view panel's SetViewIcon property.
    ''' </summary>
    Public Sub SetViewIcon(ByVal nCurNote As Integer)
        ViewPanelControl1.SetViewIcon = nCurNote
    End Sub
#End Region


#Region "frmGround"

    ''' <summary>
    ''' Looks at the first open form named ToastForm only. A toast tagged 1, which ShowToast gives
    ''' to 5000 ms toasts such as the full-screen guide, stays open. Any other toast is closed.
    ''' </summary>
    Public Sub HidefullScreenGuide()
        For Each mF As Form In System.Windows.Forms.Application.OpenForms
            If mF.Name = "ToastForm" Then
                If mF.Tag = 1 Then
                    Return
                Else
                    mF.Close()
                    Exit Sub
                End If

            End If
        Next

    End Sub
    Public Sub ShowfullScreenGuide(ByVal tmr As Integer)
        ' The guide is a toast that leaves full screen when clicked; one already shown stays.
        If Application.OpenForms.OfType(Of ToastForm)().Any() Then Exit Sub
        ' String 1427 is the same text ViewFullScreen uses as the full-screen button's tooltip.
        ShowToast(tmr, CBizCom.PSMGetString(1427))
    End Sub

    ''' <summary>
    ''' StreamForceEnd runs on every call, whichever way onOff is set. An existing attention form is
    ''' closed first and this form re-enabled. When onOff is True, a new topmost, maximized
    ''' frmAttention is shown and this form is disabled until a later call with False.
    ''' </summary>
    Public Sub ShowAttentionScreen(ByVal onOff As Boolean)
        StreamForceEnd()

        For Each mF As Form In System.Windows.Forms.Application.OpenForms
            If mF.Name = "frmAttention" Then
                mF.Close()
                Exit For
            End If
        Next
        Me.Enabled = True

        If onOff Then
            Dim f = New frmAttention
            f.TopMost = True
            f.WindowState = FormWindowState.Maximized
            f.Show()
            Me.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Delegate type used to post ShowToast onto this form's thread.
    ''' </summary>
    Private Delegate Sub ShowToastDelegate(ByVal tmr As Integer, ByVal msg As String)
    ''' <summary>
    ''' From another thread, BeginInvoke posts the toast and returns at once without waiting for it
    ''' to appear.
    ''' </summary>
    Public Sub ShowToastThreadSafe(ByVal tmr As Integer, ByVal msg As String)
        If Me.InvokeRequired = True Then
            Dim delT = New ShowToastDelegate(AddressOf ShowToast)
            Me.BeginInvoke(delT, tmr, msg)
        Else

            ShowToast(tmr, msg)
        End If

    End Sub

    ''' <summary>
    ''' Only one toast is kept. The first open ToastForm is closed before the new one is created.
    ''' </summary>
    Public Sub ShowToast(ByVal tmr As Integer, ByVal msg As String)
        For Each mF As Form In System.Windows.Forms.Application.OpenForms
            If mF.Name = "ToastForm" Then
                mF.Close()
                Exit For
            End If
        Next

        Dim toast = New ToastForm(tmr, msg, Me)
        ' A 5000 ms toast gets Tag 1, which is what HidefullScreenGuide checks to leave it open.
        ' For example, tmr = 3000 gives Tag 0.
        If tmr = 5000 Then
            toast.Tag = 1
        Else
            toast.Tag = 0
        End If
        toast.Height = 50
        toast.Show()
    End Sub
    ''' <summary>
    ''' Toggles full screen while the form is disabled and the loading bar runs. The drawing form is
    ''' hidden during the change, then shown again and its area resized at the end.
    ''' </summary>
    Public Sub ViewFullScreen(ByVal bOpen As Boolean)

        LoadingProcessBarStart()
        Me.Enabled = False
        Dim scaleX As Single
        ' For example, a width of 120 gives scaleX = 1.25, so the collapsed panel width compared
        ' below is 45 * 1.25 = 56.25.
        scaleX = Me.CurrentAutoScaleDimensions.Width / 96.0F

        frmGr.Visible = False

        If bOpen Then
            Dim bi3 As New BitmapImage()
            bi3.BeginInit()
            bi3.UriSource = New Uri("/Miralix;component/Resources/MainMenu_Sub/fullscreen_exit.png", UriKind.Relative)
            bi3.EndInit()
            MainMenuStripControl1.ImageFullScreen.Source = bi3
            MainMenuStripControl1.btnFullScreen.ToolTip = CBizCom.PSMGetString(1427)

            ' The taskbar is hidden or shown only when m_nTaskBarStatus is 0.
            If (m_nTaskBarStatus = 0) Then
                HideTaskBar()
            End If

            Me.SuspendLayout()
            ' Dropping the splitter minimums to 0 lets the collapse animations shrink the side
            ' panels completely.
            Split_With_NoteBook.MinSize = 0
            Split_With_View.MinSize = 0

            Call NoteBook_Size_Animation(False)
            Call View_Size_Animation(False)
            Call Work_Size_Animation(False)

            ' The window is set to Normal before the bounds are assigned. A maximized form would
            ' store Left, Top and Size as restore bounds rather than apply them.
            Me.WindowState = FormWindowState.Normal


            ' Uses the bounds of the screen that holds this window, which need not be the primary
            ' screen.
            Dim screenBounds = Screen.FromHandle(Me.Handle()).Bounds
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None

            ConsoleWriteLine("screen width={0} mdi width ={2} GroundPanel width = {1}", Screen.PrimaryScreen.Bounds.Width, GroundPanel.ClientRectangle.Width, Me.ClientRectangle.Width)

            Me.Left = screenBounds.Left
            Me.Top = screenBounds.Top
            Me.Size = screenBounds.Size

            Me.ResumeLayout()
            frmGr.btnExitFullScreen.Visible = True


            ' DoEvents lets the new layout be processed before the 5000 ms guide toast appears.
            ' That toast is tagged 1 by ShowToast.
            Application.DoEvents()
            ShowfullScreenGuide(5000)


        Else
            frmGr.btnExitFullScreen.Visible = False

            Dim bi3 As New BitmapImage()
            bi3.BeginInit()
            bi3.UriSource = New Uri("/Miralix;component/Resources/MainMenu_Sub/fullscreen.png", UriKind.Relative)
            bi3.EndInit()
            MainMenuStripControl1.ImageFullScreen.Source = bi3
            MainMenuStripControl1.btnFullScreen.ToolTip = CBizCom.PSMGetString(1421)

            If (m_nTaskBarStatus = 0) Then
                ShowTaskBar()
            End If

            Application.DoEvents()


            ' The 45-pixel minimums are restored before the panels are re-expanded.
            Split_With_NoteBook.MinSize = 45
            Split_With_View.MinSize = 45

            ' A panel whose stored width is exactly 45 * scaleX stays collapsed; any other width
            ' is expanded again. For example, with scaleX = 1 and nNoteMaxWidth = 45, the notebook
            ' panel stays narrow.
            If (nNoteMaxWidth = 45.0F * scaleX) Then
                Call NoteBook_Size_Animation(False)
            Else
                Call NoteBook_Size_Animation(True)
            End If

            ' DoEvents between the animations lets each panel's change be processed before the
            ' next one starts.
            Application.DoEvents()

            If (nViewMaxWidth = 45.0F * scaleX) Then
                Call View_Size_Animation(False)
            Else
                Call View_Size_Animation(True)
            End If

            Application.DoEvents()

            Call Work_Size_Animation(True)

            Application.DoEvents()

            MainMenuStripControl1.VerticalAlignment = Windows.VerticalAlignment.Stretch
            ' The maximized, sizable window state is restored only after the panels are resized.
            Me.WindowState = FormWindowState.Maximized
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

        End If
        frmGr.Visible = True
        ResizeDrawArea()

        Me.Enabled = True
        LoadingProcessBarEnd(False)
    End Sub


    ''' <summary>
    ''' The merge flag is set through a synchronous Invoke at Render priority.
    ''' </summary>
    Public Sub EnabledMerge(ByVal bEnable As Boolean)
        ViewPanelControl1.Dispatcher.Invoke(Windows.Threading.DispatcherPriority.Render, New Action(Sub() ViewPanelControl1.EnabledMerge = bEnable))
    End Sub

    ''' <summary>
    ''' The note and page commands below are plain forwards to the menu toolbar, with no Dispatcher
    ''' call.
    ''' </summary>
    Public Sub AddNote()
        WorkPanelControl1.MenuToolBar.AddNote()

    End Sub

    Public Sub AddNote(ByVal nIndex As Integer, ByVal bInsert As Boolean)
        WorkPanelControl1.MenuToolBar.AddNote(nIndex, bInsert)

    End Sub

    Public Sub DuplicateNote()
        WorkPanelControl1.MenuToolBar.DuplicateNote()

    End Sub

    Public Sub DelNote()
        WorkPanelControl1.MenuToolBar.DelNote()

    End Sub
    Public Sub PrevPage()
        WorkPanelControl1.MenuToolBar.PrevNote()

    End Sub

    Public Sub NextPage()
        WorkPanelControl1.MenuToolBar.NextNote()

    End Sub
    Public Sub TagMode()
        WorkPanelControl1.MenuToolBar.TagMode()
    End Sub
    ''' <summary>
    ''' Does nothing while m_bLoading is set. Otherwise the update is only queued with BeginInvoke,
    ''' so it may run after this method returns.
    ''' </summary>
    Public Sub SetStatus()
        If m_bLoading = True Then
            Return
        End If
        WorkPanelControl1.MenuToolBar.Dispatcher.BeginInvoke(New Action(Sub() WorkPanelControl1.MenuToolBar.SetStatus()))
    End Sub

    ''' <summary>
    ''' Invoke waits for the title to be set on the toolbar's thread.
    ''' </summary>
    Public Sub SetInputTitleText(ByVal sTitle As String)
        WorkPanelControl1.MenuToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.MenuToolBar.SetInputTitleText(sTitle)))
    End Sub

    ''' <summary>
    ''' Unlike the setter above, this reads the title without the Dispatcher, on the caller's
    ''' thread.
    ''' </summary>
    Public Function GetWorkSheetTitle() As String
        Return WorkPanelControl1.MenuToolBar.GetWorkSheetTitle
    End Function

    Public Sub DefaultFitPage()
        WorkPanelControl1.MenuToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.MenuToolBar.DefaultFitPage()))
    End Sub
    Public Sub DefaultNormalPage()
        WorkPanelControl1.MenuToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.MenuToolBar.DefaultNormalPage()))
    End Sub
    Public Sub Select_FitPage()
        WorkPanelControl1.MenuToolBar.Select_FitPage()
    End Sub
    Public Sub Select_FitWidth()
        WorkPanelControl1.MenuToolBar.Select_FitWidth()
    End Sub


    Public Sub ConnectObvanorSmartPen()
        WorkPanelControl1.MenuToolBar.ConnectObvanorSmartPen()
    End Sub

    ''' <summary>
    ''' nChkPen is not used. The check is queued at DataBind priority. The Try only catches errors
    ''' from queuing, not from the queued action.
    ''' </summary>
    Public Sub CheckConnectObvanorPen(ByVal nChkPen As Integer)

        Try
            WorkPanelControl1.MenuToolBar.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.DataBind, New Action(Sub() WorkPanelControl1.MenuToolBar.CheckConnectObvanorPen(Me)))
        Catch ex As Exception

        End Try


    End Sub

    Public Sub SetBatteryInfo(ByVal nPenBattery As Integer, ByVal nStationBattery As Integer)
        WorkPanelControl1.MenuToolBar.SetBatteryInfo(nPenBattery, nStationBattery)
    End Sub

    ''' <summary>
    ''' Each tool-selection method here waits, through Invoke, until the drawing toolbar has
    ''' switched tools.
    ''' </summary>
    Public Sub PenMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_Pen()))
    End Sub

    Public Sub HPenMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_HPen()))
    End Sub

    Public Sub BPenMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_BPen()))
    End Sub
    Public Sub EraserMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_Eraser()))
    End Sub
    Public Sub EraserCutBMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_EraserCutB()))
    End Sub

    Public Sub EraserCutSMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_EraserCutS()))
    End Sub

    ''' <summary>
    ''' netAction is passed unchanged to Select_AllClear and defaults to 0.
    ''' </summary>
    Public Sub AllClear(Optional ByVal netAction As Byte = 0)
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_AllClear(netAction)))
    End Sub

    Public Sub OpenImage()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_Image()))
    End Sub
    Public Sub TextMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_Text()))
    End Sub
    Public Sub EditMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_Edit()))
    End Sub
    Public Sub EditLassoMode()
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_EditLasso()))
    End Sub

    Public Sub ShowMic(ByVal bVisible As Boolean)
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.Select_Mic(bVisible)))
    End Sub
    Public Sub SetThick(ByVal nThick As Integer)
        ' SetPenThickUnChecked is always called with True as its second argument.
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.SetPenThickUnChecked(nThick, True)))
    End Sub

    Public Sub Setcolor(ByVal _color As Color)
        WorkPanelControl1.DrawToolBar.Dispatcher.Invoke(New Action(Sub() WorkPanelControl1.DrawToolBar.SetPenColor(_color)))
    End Sub


    Public Sub SetFontComboBox(ByVal sFontName As String, ByVal dFontSize As Single, ByVal fontColor As Color, ByVal alignmentt As Integer)
        WorkPanelControl1.DrawToolBar.SetFontComboBox(sFontName, dFontSize, fontColor, alignmentt)
    End Sub


    Public Sub TurnOnOffText(ByVal bOn As Boolean)
        WorkPanelControl1.DrawToolBar.TurnOnOffText(bOn)
    End Sub

    ''' <summary>
    ''' These getters return fixed defaults when the work panel or its drawing toolbar does not
    ''' exist yet: Arial, size 22, black, left-aligned.
    ''' </summary>
    Public Function GetDefaultFontName() As String
        If (WorkPanelControl1 IsNot Nothing AndAlso WorkPanelControl1.DrawToolBar IsNot Nothing) Then
            Return WorkPanelControl1.DrawToolBar.GetFontName
        End If
        Return "Arial"
    End Function

    Public Function GetDefaultFontSize() As Single
        If (WorkPanelControl1 IsNot Nothing AndAlso WorkPanelControl1.DrawToolBar IsNot Nothing) Then
            Return WorkPanelControl1.DrawToolBar.GetFontSize
        End If
        Return 22
    End Function

    Public Function GetDefaultFontColor() As Color
        If (WorkPanelControl1 IsNot Nothing AndAlso WorkPanelControl1.DrawToolBar IsNot Nothing) Then
            Return WorkPanelControl1.DrawToolBar.GetFontColor
        End If
        Return Color.Black
    End Function

    Public Function GetDefaultTextAlign() As Single
        If (WorkPanelControl1 IsNot Nothing AndAlso WorkPanelControl1.DrawToolBar IsNot Nothing) Then
            Return WorkPanelControl1.DrawToolBar.GetTextAlign
        End If
        ' The enum value Left is returned converted to the Single return type.
        Return System.Windows.Forms.HorizontalAlignment.Left
    End Function


    Public Sub SetBtnChecked(ByVal _state As Integer)
        WorkPanelControl1.DrawToolBar.SetBtnChecked(_state)
    End Sub
#End Region

#Region "MainMenu Strip"
    Public Sub SaveAsMenu_Enabled(ByVal bEnable As Boolean)
        MainMenuStripControl1.SaveAsMenu_Enabled(bEnable)
    End Sub

    Public Sub SearchMode()
        MainMenuStripControl1.SearchMode()
    End Sub

    Public Sub MainOption()
        MainMenuStripControl1.CallOptionDialog("")
    End Sub

    Public Sub CheckExpandItem(ByVal bNote As Boolean)
        MainMenuStripControl1.CheckExpandItem(bNote)
    End Sub

    Public Sub PasteNoteEnabled(ByVal bEnable As Boolean)
        MainMenuStripControl1.NotePasteNoteEnabled(bEnable)
    End Sub

#End Region

#Region "ConnectTimer"

    ''' <summary>
    ''' The value goes to System.Timers.Timer as its interval in milliseconds, so 10000 means ten
    ''' seconds. An existing timer is reused with its original interval, since a new one is created
    ''' only when the field is Nothing.
    ''' </summary>
    Public Sub ConnectingTimerStart(ByVal nSecond As Integer)
        If ConnectTimer Is Nothing Then
            ConnectTimer = New System.Timers.Timer(nSecond)
        End If
        ConnectTimer.Start()
    End Sub
    ''' <summary>
    ''' Stops and disposes the timer and clears the field, so the next start builds a fresh timer
    ''' with the new interval.
    ''' </summary>
    Public Sub ConnectingTimerEnd()
        If ConnectTimer Is Nothing Then
            Return
        End If
        If ConnectTimer.Enabled Then
            ConnectTimer.Stop()
        End If
        ConnectTimer.Dispose()
        ConnectTimer = Nothing
    End Sub

    ''' <summary>
    ''' The handler is bound by Handles, so each Timer assigned to ConnectTimer gets it. Stopping
    ''' first makes the timeout fire once per start.
    ''' </summary>
    Public Sub ClickAliveTime_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ConnectTimer.Elapsed

        ConnectTimer.Stop()

        ' With no pen connected at timeout, the failure path runs using the current value of
        ' DeviceConnectMsg. That flag is set to True only afterwards, so failures after this
        ' always show the message box.
        If bPenConnect Then
        Else
            DeviceConnectFail()
        End If
        DeviceConnectMsg = True

    End Sub
#End Region

#Region "Device Pen"

    ''' <summary>
    ''' bConnectObvanor blocks overlapping connect attempts. DeviceConnectFail, the reader's
    ''' connected pen (frmGround.ReadQMessage) and DisConnectPen clear it.
    ''' </summary>
    Public Sub ConnectObvanor()
        ' A second call while an attempt is under way returns here. The flag is set before any
        ' other work.
        If bConnectObvanor Then
            Return
        End If
        bConnectObvanor = True

        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(AddressOf ConnectObvanor))
            Else
                ' On the UI thread a new frmPenLooking is created and shown, owned by frmGr.
                ' Errors from showing it are swallowed.
                m_PenLooking = Nothing

                m_PenLooking = New frmPenLooking()
                m_PenLooking.m_MDI = Me

                m_PenLooking.Show(frmGr)
                m_PenLooking.BringToFront()
            End If
        Catch ex As Exception

        End Try
        Try
            ' When a pen is already connected, the call disconnects it on the UI thread and
            ' returns. Otherwise ConnectPen runs on a new thread so the form stays responsive.
            If bPenConnect Then

                If Me.InvokeRequired Then
                    Me.Invoke(New MethodInvoker(AddressOf DisConnectPen))
                    Return
                End If

                DisConnectPen()
                Return
            End If

            Dim SearchThread As New Thread(AddressOf ConnectPen)
            SearchThread.Start()

        Catch ex As Exception
            BizCom.CBizCom.PNFMsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called once a pen is connected. It closes the search form, then cancels the first open
    ''' ObvanorMsgBox3Button, the prompt DeviceConnectFail shows. If m_PenLooking is Nothing, the
    ''' exception skips that loop, so such a prompt stays open.
    ''' </summary>
    Public Sub DeviceConnectSuccess()
        Try
            m_PenLooking.Close()

            For Each F As Form In System.Windows.Forms.Application.OpenForms
                If F.Name = "ObvanorMsgBox3Button" Then
                    F.DialogResult = DialogResult.Cancel
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        ' The visibility update is queued at Background priority, so it runs after the synchronous
        ' steps below.
        WorkPanelControl1.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New Threading.SendOrPostCallback(AddressOf ChangeConnectVisible), Nothing)

        WorkPanelControl1.PenStatePopup(True, Me)

        MainMenuStripControl1.PenConnectMenu.IsEnabled = False

        ' bPenCCalibMode is set before SetCalibMode(False) is called. The pen-down threshold comes
        ' from PenThreshold_RegLoad.
        bPenCCalibMode = True
        SetCalibMode(False)
        SetPenDownThreshold(PenThreshold_RegLoad())

        ChangeCaliMenuItemToObvanorModel(ObvanorModelCode, SmartMakerStationPosition)

        SetCaliWorkArea(WORKAREA_RECT_CURRENT, False)
        SetCaliWorkAreaChecked(WORKAREA_RECT_CURRENT)
        CheckOCRCrypt()

        ' In modes 91 and 92 the current tool is kept. In any other mode the pen tool is selected
        ' on the UI thread.
        Select Case frmGr.m_nMode
            Case 91, 92
            Case Else

                If Me.InvokeRequired Then
                    Me.Invoke(New MethodInvoker(AddressOf PenMode))
                Else
                    PenMode()
                End If
        End Select

        Try
            MouseFlagDisable()
        Catch ex As Exception

        End Try

        frmGr.SetObvanorPenModelCode()
    End Sub

    Public Sub PenLookingClose()
        Try
            If Not m_PenLooking Is Nothing Then
                m_PenLooking.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Closes the search form and queues the connect-visibility update. The message box is shown
    ''' only when DeviceConnectMsg is set.
    ''' </summary>
    Public Sub DeviceConnectFail()
        PenLookingClose()
        WorkPanelControl1.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New Threading.SendOrPostCallback(AddressOf ChangeConnectVisible), Nothing)

        Try
            Dim nChkPen As Integer = -1

            If DeviceConnectMsg Then
                Dim sMsgText As String = BizCom.CBizCom.PSMGetString(1142)
                ' The message template's [DEVICE] and [CONNECT] placeholders are filled with
                ' strings 1403 and 1317.
                sMsgText = sMsgText.Replace("[DEVICE]", BizCom.CBizCom.PSMGetString(1403))
                sMsgText = sMsgText.Replace("[CONNECT]", BizCom.CBizCom.PSMGetString(1317))

                ' Invoke blocks the calling thread until the user answers. The returned value
                ' is 0, 1 or -1 (see ShowObvanorMsgBox3Button).
                nChkPen = Me.Invoke(New SendMessageBox_Delegate(AddressOf ShowObvanorMsgBox3Button), sMsgText)

                ' Choosing Retry (1) resets the HID device, but only when the USB PID reported by
                ' Module1 is 5376.
                If nChkPen = 1 And Module1.GetUSBPID = 5376 Then
                    Module1.PHCResetHID()
                End If
            End If

            ' The connection check is queued whether or not a message was shown.
            WorkPanelControl1.MenuToolBar.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.DataBind, New Action(Sub() WorkPanelControl1.MenuToolBar.CheckConnectObvanorPen(Me)))
        Catch ex As Exception

        End Try
        ' Outside the Try, so the guard is cleared even when the prompt or queuing throws,
        ' allowing a new connect attempt.
        bConnectObvanor = False
        Try
            MouseFlagDisable()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Like ConnectObvanor, but bConnectObvanor is set only after the search form is handled, and
    ''' nPort is passed to ConnectPen as the thread's start argument.
    ''' </summary>
    Public Sub ConnectObvanorWithPort(ByVal nPort As Integer)
        If bConnectObvanor Then
            Return
        End If
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New Action(Of Integer)(AddressOf ConnectObvanorWithPort), nPort)
            Else
                m_PenLooking = Nothing

                m_PenLooking = New frmPenLooking()
                m_PenLooking.m_MDI = Me

                m_PenLooking.Show(frmGr)
                m_PenLooking.BringToFront()
            End If
        Catch ex As Exception

        End Try
        bConnectObvanor = True

        Try

            If Not bPenConnect Then
                Dim SearchThread As New Thread(AddressOf ConnectPen)
                SearchThread.Start(nPort)
                Return
            End If

            ' A connected pen is disconnected through a synchronous Invoke.
            Me.Invoke(New MethodInvoker(AddressOf DisConnectPen))
        Catch ex As Exception
            BizCom.CBizCom.PNFMsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' CURRENT_MARKER_DIRECT is stored immediately. The two menu updates are only queued at
    ''' DataBind priority, so they may run after this returns.
    ''' </summary>
    Public Sub ChangeCaliMenuItemToObvanorModel(ByVal nModelCode As Integer, ByVal nStationPosition As Integer)
        CURRENT_MARKER_DIRECT = nStationPosition
        WorkPanelControl1.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.DataBind, New Action(Sub() WorkPanelControl1.MenuToolBar.CalibrationVisibleChange(nModelCode, nStationPosition)))
        MainMenuStripControl1.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.DataBind, New Action(Sub() MainMenuStripControl1.CalibrationVisibleChange(nModelCode, nStationPosition)))
    End Sub

    ''' <summary>
    ''' Resets USB import state: any running import is stopped first, the new-import count becomes
    ''' the string "0", and its indicator is hidden.
    ''' </summary>
    Public Sub DisConnectUsb()
        If bImporting Then
            DoImportStop()
        End If

        bUsbConnect = False
        DINewCount = "0"
        ChangeNewImportVisible(False)
        ' The menus are switched to model code 3, while ObvanorModelCode itself is set to 0
        ' below.
        ChangeCaliMenuItemToObvanorModel(3, SmartMakerStationPosition)
        ' Drawing-form resets run only when frmGr exists.
        If frmGr Is Nothing = False Then

            MouseFlagDisable()
            frmGr.bFirstPenStart = True

            CheckModifySave()
            frmGr.bFirstDataReceive = False
        End If
        ' The model code is cleared after the menus were switched.
        ObvanorModelCode = 0
        ' Off the UI thread, RefreshBookAndView is posted. On the UI thread, only the loading bar
        ' is ended, with no book or view refresh.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf RefreshBookAndView))
        Else

            LoadingProcessBarEnd(False)
        End If


    End Sub

#End Region

    ''' <summary>
    ''' Gives keyboard focus back to this form.
    ''' </summary>
    Public Sub GetFocus()
        Me.Focus()
    End Sub
End Class
