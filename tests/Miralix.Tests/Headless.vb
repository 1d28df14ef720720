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
        ' A dialog that start-up shows modally (the first-launch tutorial) is closed as its user would.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                        If frm.Modal Then
                                            Console.WriteLine("Closing dialog " & frm.GetType().Name)
                                            frm.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        mdi.Show()
        Application.DoEvents()
        closer.Stop()
        Return mdi
    End Function
End Module
