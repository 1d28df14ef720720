' Mono has no WPF: the tests copy the WPF shells of stubs/WpfShell beside them, so the main window is
' made with its own constructor and started by showing it, as the program does.
Friend Module Headless
    ' The runner's own arguments would be taken for a book to open: the program is started as it is
    ' from its icon, with no arguments (Mono's embedding call sets what GetCommandLineArgs returns).
    <Runtime.InteropServices.DllImport("__Internal")>
    Friend Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As String()) As Integer
    End Function

    ' Exceptions that the program's event handlers reported to Application.ThreadException.
    Friend ReadOnly Faults As New List(Of Exception)
    Private bHooked As Boolean

    Friend Function MainWindow() As MDIParent1forWPF
        If Not bHooked Then
            bHooked = True
            AddHandler Application.ThreadException, Sub(s, e)
                                                        Console.WriteLine("UI exception: " & e.Exception.ToString())
                                                        Faults.Add(e.Exception)
                                                    End Sub
        End If
        mono_runtime_set_main_args(1, {GetType(MDIParent1forWPF).Assembly.Location})
        Dim mdi As New MDIParent1forWPF()
        ' Dialogs that start-up shows modally (the first-launch tutorial, the pen search's failure box)
        ' are closed as their user would; its new book's name is taken as offered.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                        If frm.Modal Then
                                            Console.WriteLine("Closing dialog " & frm.GetType().Name)
                                            If TypeOf frm Is dropboxFileName Then frm.DialogResult = DialogResult.OK Else frm.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        mdi.Show()
        ' The pen search runs on a thread of its own and the name is asked for by a timer, so start-up
        ' is over when both have been answered, whenever they come.
        StreamingTests.WaitFor(Function() Not bConnectObvanor AndAlso Not String.IsNullOrEmpty(mdi.frmGr.m_szOPenFileName), 60)
        closer.Stop()
        Assert.False(bConnectObvanor, "the start-up pen search did not end")
        Assert.NotEmpty(mdi.frmGr.m_szOPenFileName)
        Return mdi
    End Function
End Module
