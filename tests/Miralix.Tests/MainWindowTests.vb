Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

' Start-up and close of the main window, run through its own Load and OnClosing.
<Collection("UI")>
Public Class MainWindowTests
    <Fact>
    Public Sub StartUpReadsBackTheSettingsThatCloseSaved()
        Dim mdi = Headless.MainWindow()
        Assert.Empty(Headless.Faults)
        ObvanorModelCodeLast = 3
        WORKAREA_RECT_MANUAL_LAST_H = New Rectangle(11, 22, 333, 444)
        gDefaultWorkAreaTypeForSP = WorkAreaType.A4
        gDefaultWorkAreaTypeForSM_V = WorkAreaType.BFT_3X5
        SmartMakerStationPosition = StationPosition.RIGHT
        LoginDomain = "notes.localhost"
        ' The shapes' colour and thickness, as picked for a rectangle.
        mdi.frmGr.SetShape(5, 0, False, False)
        mdi.frmGr.SetColor(Color.Red)
        mdi.frmGr.SetThick(7)
        mdi.Close()

        ObvanorModelCodeLast = 999
        WORKAREA_RECT_MANUAL_LAST_H = Rectangle.Empty
        gDefaultWorkAreaTypeForSP = 0
        gDefaultWorkAreaTypeForSM_V = 0
        SmartMakerStationPosition = StationPosition.LEFT
        LoginDomain = ""
        mdi = Headless.MainWindow()
        Assert.Empty(Headless.Faults)
        Assert.Equal(3, ObvanorModelCodeLast)
        Assert.Equal(New Rectangle(11, 22, 333, 444), WORKAREA_RECT_MANUAL_LAST_H)
        Assert.Equal(CInt(WorkAreaType.A4), gDefaultWorkAreaTypeForSP)
        Assert.Equal(CInt(WorkAreaType.BFT_3X5), gDefaultWorkAreaTypeForSM_V)
        Assert.Equal(CInt(StationPosition.RIGHT), SmartMakerStationPosition)
        Assert.Equal("notes.localhost", LoginDomain)
        Assert.Equal({Color.Red.ToArgb(), 7}, {mdi.frmGr.m_FigColor.ToArgb(), mdi.frmGr.m_FigThick})
        mdi.Close()
    End Sub

    ' A first start on a new profile: the page toolbar's Loaded handler reads the pen ports and fills the
    ' zoom list (the WPF shells raise no Loaded, so the handler is called as WPF calls it).
    <Fact>
    Public Sub OnAFirstStartTheToolbarFillsItsZoomList()
        Dim mdi = Headless.MainWindow()
        Dim toolbar = mdi.WorkPanelControl1.MenuToolBar
        Click(toolbar, "MainMenuStripControl2_Loaded")
        Dim zoom = toolbar.ScaleWorkSpace.ItemsSource.Cast(Of String)().ToArray()
        Assert.Equal(10, zoom.Length)
        Assert.Equal({"25%", "100%", "200%"}, {zoom(0), zoom(3), zoom(7)})
        mdi.Close()
    End Sub

    ' A handler of the toolbar, called as WPF calls it on a click (or, for Loaded, when it is shown).
    Private Shared Sub Click(ByVal toolbar As MainMenuStripControl2, ByVal handler As String)
        DialogTests.Raise(toolbar, handler, toolbar, Nothing)
    End Sub

    ' New page, Previous and Next from the page toolbar: the loading window is shown on its own thread
    ' and closed around each change, and that thread shows no "Loading start" box.
    <Fact>
    Public Sub PageChangesCloseTheLoadingWindowWithoutAMessageBox()
        Dim gr = CanvasTests.NewPage()
        Dim toolbar = gr.frmMDI.WorkPanelControl1.MenuToolBar
        Click(toolbar, "btnNewNote_Click")
        Assert.Equal("2/2", gr.GetPageInfo())
        Click(toolbar, "btnPrev_Click")
        Assert.Equal("1/2", gr.GetPageInfo())
        Click(toolbar, "btnNext_Click")
        Assert.Equal("2/2", gr.GetPageInfo())
        Click(toolbar, "btnZoomIn_Click")
        Click(toolbar, "btnZoomOut_Click")
        Assert.Null(gr.frmMDI.m_frmLoading)
        Assert.False(gr.m_ReadQThreadPause)
        ' The box would come from the loading window's thread, so it is waited for, bounded.
        Assert.False(StreamingTests.WaitFor(Function() Application.OpenForms.Cast(Of Form)().Any(Function(frm) frm.GetType().DeclaringType Is GetType(MessageBox))))
        gr.frmMDI.Close()
    End Sub

    ' A pick in the zoom box (WPF sets the index, then raises SelectionChanged): the page takes the
    ' zoom, the box keeps it, and at 25% the zoom-out button is disabled.
    <Fact>
    Public Sub TheZoomBoxKeepsThePickedZoomAndDisablesZoomOutAt25()
        Dim gr = CanvasTests.NewPage()
        Dim toolbar = gr.frmMDI.WorkPanelControl1.MenuToolBar
        Click(toolbar, "MainMenuStripControl2_Loaded")
        For Each pick In {Tuple.Create(3, 1.0), Tuple.Create(4, 1.25), Tuple.Create(6, 1.75), Tuple.Create(0, 0.25)}
            toolbar.ScaleWorkSpace.SelectedIndex = pick.Item1
            toolbar.ScaleWorkSpace_SelectionChanged(toolbar.ScaleWorkSpace, Nothing)
            Assert.Equal(pick.Item1, toolbar.ScaleWorkSpace.SelectedIndex)
            Assert.Equal(pick.Item2, gr.m_dZoomRate, 3)
        Next
        Assert.False(toolbar.btnZoomOut.IsEnabled)
        Assert.True(toolbar.btnZoomIn.IsEnabled)
        gr.frmMDI.Close()
    End Sub
End Class
