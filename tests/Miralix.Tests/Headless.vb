' Mono has no WPF: the tests copy the WPF shells of stubs/WpfShell beside them, so the main window is
' made with its own constructor and started by showing it, as the program does.
Friend Module Headless
    Friend Function MainWindow() As MDIParent1forWPF
        Dim mdi As New MDIParent1forWPF()
        AddHandler Application.ThreadException, Sub(s, e) Console.WriteLine("UI exception: " & e.Exception.ToString())
        mdi.Show()
        Application.DoEvents()
        Return mdi
    End Function
End Module
