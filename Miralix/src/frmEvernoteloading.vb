Imports System.Windows

''' <summary>
''' The Evernote and OneNote upload window: the view of frmloading2, running the upload that ChannelString names
''' ("evernote" or "onenote"). The upload closes it through Finish.
''' </summary>
Public Class frmEvernoteloading
    Inherits frmloading2

    Public ChannelString As String = String.Empty

    Sub New(ByVal _frmGr As frmGround)
        MyBase.New(_frmGr, Nothing)
    End Sub

    Protected Overrides Sub RunJob()
        Select Case ChannelString
            Case "evernote"
                Dim api As New EverNoteAPI(m_frmGr)
                api.SendNote()
            Case "onenote"
                m_frmGr.ThreadOnenoteStart()
        End Select
    End Sub

    Protected Overrides Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        ' The Evernote upload stops after the current book.
        EvernoteNewApi.bEvernoteStop = DropBoxProcess.DROPSTOP
    End Sub
End Class
