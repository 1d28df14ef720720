' Turns one presentation file into a series of image files in the working folder wDir, and offers
' small helpers for reading and writing text files. OpenOffice takes the shell route: DirCheck
' clears wDir, then a CImagePrinter built from the file name runs a print step. MakePPTIamge
' instead exports each slide of the ppt field as a JPG. Both paths call DirCheck first, so every
' run starts from an empty folder. Errors in either path are shown through PNFMsgBox rather than
' thrown.
Option Explicit On 

Imports System.Globalization
Imports Microsoft.Office.Interop
Imports BizCom.CBizCom
Imports TalreLor.CPNFCom
Imports System.IO
Imports System.Runtime.InteropServices

Public Class COfficeMan

    Dim fileName As String
    Dim ppt As PowerPoint.Presentation
    Dim newCulture As CultureInfo
    Dim OldCulture As CultureInfo
    Dim pptApp As PowerPoint.ApplicationClass

    Public wDir As String
    Public m_nOrientation As Single

    Public Sub New(ByVal fname As String)
        fileName = fname
        ' This is the default folder that DirCheck empties on each run, so anything already stored
        ' there is lost.
        wDir = "C:\temp\_PNF_WORKTEMP"
    End Sub

    ''' <summary> Makes PPT Image Files </summary>
    Public Sub OpenOffice()
        MakeImageByShell()
        ' Blocks the calling thread for 2000 ms after the shell step returns.
        System.Threading.Thread.Sleep(2000)

    End Sub


    ''' <summary> Makes PPT Image Files </summary>
    Public Sub MakePPTIamge()
        Try

            DirCheck()

            ' 모니터 사이즈로 변환
            Dim nScrWidth As Integer
            Dim nScrHeight As Integer
            Dim lWidth As Integer
            Dim lHeight As Integer
            Dim i As Integer
            Dim nWidth As Integer
            Dim nHeight As Integer

            nScrWidth = BizCom.CBizCom.GetWorkingMonitorRect.Width
            nScrHeight = BizCom.CBizCom.GetWorkingMonitorRect.Height

            For i = 0 To ppt.Slides.Count - 1
                lWidth = (ppt.Slides(i + 1).Master.Width)
                lHeight = (ppt.Slides(i + 1).Master.Height)

                ' 그림 크기 구하기
                If (lHeight / lWidth) > (nScrHeight / nScrWidth) Then
                    nHeight = nScrHeight
                    nWidth = nScrHeight * (lWidth / lHeight)
                Else
                    nWidth = nScrWidth
                    nHeight = nScrWidth * (lHeight / lWidth)
                End If
                ' The index is zero-based and padded to three digits, so the first slide becomes
                ' temp000.jpg.
                ppt.Slides(i + 1).Export(String.Format("{0}\\temp{1:000}.jpg", wDir, i), "JPG", nWidth, nHeight)
            Next

            ppt.Close()

        Catch exp As Exception
            PNFMsgBox(exp.ToString)
        End Try
    End Sub


    ''' <summary> Checks the directory </summary>
    Public Sub DirCheck()
        '디렉토리 없으면 만든다
        If Directory.Exists(wDir) = True Then
            ' Only files are deleted; subfolders inside wDir are left in place.
            For Each sFileName As String In System.IO.Directory.GetFiles(wDir)
                System.IO.File.Delete(sFileName)
            Next
        Else
            Directory.CreateDirectory(wDir)
        End If
    End Sub

    
    ''' <summary> Makes images by the shell </summary>
    Public Sub MakeImageByShell()
        Try
            
            DirCheck()

            Dim _cip As New CImagePrinter(fileName)
            ' The orientation must be copied before RunPrt runs.
            _cip.m_nOrientation = m_nOrientation
            ' The Finally block runs UndoDefaultPrint even if ShellExecutePrint throws. In that
            ' case SetDefaultZanPrt is skipped and the outer Catch reports the error.
            If (_cip.RunPrt(2) = True) Then
                Try
                    _cip.ShellExecutePrint()
                Finally
                    _cip.UndoDefaultPrint()
                End Try
                _cip.SetDefaultZanPrt(2)
            End If

        Catch exp As Exception
            PNFMsgBox(exp.ToString)
        End Try

    End Sub
    
    Public Function GetFileContents(ByVal FullPath As String, _
     Optional ByRef ErrInfo As String = "") As String

        Dim strContents As String
        Dim objReader As StreamReader

        ' On any failure the method returns this empty string, and the exception message goes into
        ' the ByRef ErrInfo.
        strContents = ""

        Try

            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()

        Catch Ex As Exception

            ErrInfo = Ex.Message

        End Try


        GetFileContents = strContents

    End Function

    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, _
        Optional ByVal ErrInfo As String = "") As Boolean

        Dim bAns As Boolean = False
        Dim objReader As StreamWriter
        Try
            ' This constructor overwrites an existing file at FullPath. The result is True only
            ' when the write and close both succeed.
            objReader = New StreamWriter(FullPath)
            objReader.Write(strData)
            objReader.Close()
            bAns = True

        Catch Ex As Exception

            ErrInfo = Ex.Message
        End Try

        SaveTextToFile = bAns

    End Function


End Class
