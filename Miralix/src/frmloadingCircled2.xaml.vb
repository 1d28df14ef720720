''' <summary>
''' Busy window that LoadingProcessBarStart shows on its own thread while the main window works.
''' </summary>
Partial Public Class frmloadingCircled2

    ''' <summary>
    ''' Shows a status text, such as a percentage, under the animation.
    ''' </summary>
    Public Sub draw(ByVal szStr As String)
        txtStatus.Text = szStr
    End Sub

End Class
