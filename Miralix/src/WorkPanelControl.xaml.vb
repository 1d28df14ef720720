' Forwards panel requests to its hosted menu and draw toolbars so callers reach both through one
' control. Tooltips and enabling go to both, mic reset and lasso mode only to the draw toolbar,
' and the pen icon only to the menu toolbar.
Imports System.Windows.Controls

Partial Public Class WorkPanelControl

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Only the menu toolbar receives bInit.
    ''' </summary>
    Public Sub LoadToolTip(ByVal bInit As Boolean)
        Me.MenuToolBar.LoadToolTip(bInit)
        Me.DrawToolBar.LoadToolTip()
    End Sub

    Public Sub UIEnabled(ByVal bEnabled As Boolean, ByVal nUsrType As Integer)
        Me.MenuToolBar.UIEnabled(bEnabled, nUsrType)
        Me.DrawToolBar.UIEnabled(bEnabled, nUsrType)
    End Sub

    Public Sub DefaultMic()
        'ツールバーマイク
        If Me.DrawToolBar.BtnMic.IsChecked Then
            Me.DrawToolBar.BtnMic.IsChecked = False
        End If
    End Sub

    Public Sub EditLassoMode()
        Me.DrawToolBar.Select_EditLasso()
    End Sub

    Public Sub PenConnect_Change_Icon(ByVal bPenConnect As Boolean)
        Me.MenuToolBar.PenConnect_Change_Icon(bPenConnect)
    End Sub

    Public Sub PenStatePopup(ByVal bConnect As Boolean, ByVal _parent As System.Windows.Forms.Form)
        ' Queued at Background priority on this control's dispatcher, so the status window is
        ' created and shown after pending higher-priority UI work; each call opens another window.
        Me.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New System.Threading.SendOrPostCallback(Sub()
                                                                                                                                Dim oFrmPenStatus As New frmPenStatus(_parent, bConnect)
                                                                                                                                oFrmPenStatus.Show()
                                                                                                                            End Sub), Nothing)

    End Sub

End Class
