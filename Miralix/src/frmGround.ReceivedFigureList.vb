Imports System.IO
Imports System.Threading

''' <summary>
''' Network members of frmGround: figures received from the stream and the download of a file
''' that a member shares.
''' </summary>
Partial Public Class frmGround

    Public Enum ObjMain
        TextInput = PNFDEF_ObjectType.Text
    End Enum

    Public Enum ObjType
        TEXTINPUT = ePNFOBJ_TypeSub_Text.OBJTEXT_TEXT
    End Enum

    ''' <summary>
    ''' Sets a received figure up as SetRecvFigure does for strokes: its mode, its sender's object
    ''' id and its corners, which the callers have already scaled to workSize (picMain).
    ''' </summary>
    Public Sub SetRecvFigureList(ByVal fig As CFigure, ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal recvFigSeqment As UInt32,
                                 ByVal workSize As Size, ByVal ptStart As PointF, ByVal ptEnd As PointF)
        fig.m_nMode = nMode
        fig.m_nSubMode = nSubMode
        fig.m_ObjSeq = recvFigSeqment
        fig.m_ptStart = ptStart
        fig.m_ptEnd = ptEnd
        fig.m_nAlpha = GlobalVars.g_AlphaVal
        fig.m_WorkAreaCur = workSize
        fig.m_WorkAreaOrg = workSize
    End Sub

    ''' <summary>
    ''' Thread of DownloadTempFile: downloads fileInfo.url to fileInfo.sFilePath through
    ''' DownLoadFile_Completed, waits for it (at most a minute) and ends the loading bar.
    ''' </summary>
    Private Sub DownLoadTmpFile_Proc(ByVal args As Object)
        Dim threadArgs = CType(args, Dictionary(Of String, Object))
        Dim fileInfo = CType(threadArgs("fileInfo"), DownloadFileInfo)
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(fileInfo.sFilePath))
            Using gWebClient As New Net.WebClient
                AddHandler gWebClient.OpenReadCompleted, AddressOf DownLoadFile_Completed
                gWebClient.OpenReadAsync(New Uri(fileInfo.url), fileInfo.sFilePath)
                resetDone.WaitOne(60000)
            End Using
        Catch ex As Exception
            ConsoleWriteLine("DownLoadTmpFile_Proc usrId={0} error - {1}", threadArgs("usrId"), ex.Message)
        End Try
        bDownloadBKFile = False
        frmMDI.BeginInvoke(New MethodInvoker(Sub() frmMDI.LoadingProcessBarEnd(False)))
    End Sub
End Class
