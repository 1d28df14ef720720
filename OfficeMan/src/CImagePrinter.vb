Imports System.Diagnostics
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Prints a document through the image printer, a Windows virtual printer that saves every printed
''' page as an image file in the folder of its configuration (COfficeMan.wDir). The printer is made
''' the default printer, the document is printed by the shell "print" verb of the program that
''' opens it, and the user's default printer is restored afterwards.
''' </summary>
Public Class CImagePrinter

    ' The image printers that the program knows, both of them colour printers (mode 2).
    Private Shared ReadOnly ZanPrinterNames() As String = {"Obvanor Image Printer (Color)", "eBeam Image Printer (Color)"}

    Public m_nOrientation As Single
    Private m_sFileName As String
    Private m_sZanPrinter As String
    Private m_sOldDefault As String

    <DllImport("winspool.drv", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SetDefaultPrinter(ByVal Name As String) As Boolean
    End Function

    Public Sub New(ByVal fileName As String)
        m_sFileName = fileName
    End Sub

    ''' <summary>The folder that an installed image printer keeps its configuration in.</summary>
    Public Function GetZanConfigurationDir(ByVal printerName As String) As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), printerName)
    End Function

    ''' <summary>Picks the first installed image printer of the mode; none leaves it empty.</summary>
    Public Sub SetDefaultZanPrt(ByVal nMode As Integer)
        m_sZanPrinter = Nothing
        For Each sName As String In PrinterSettings.InstalledPrinters
            If Array.IndexOf(ZanPrinterNames, sName) >= 0 Then
                m_sZanPrinter = sName
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes the image printer of the mode the default printer and keeps the old default for
    ''' UndoDefaultPrint. False when no image printer is installed or it cannot be made the default.
    ''' </summary>
    Public Function RunPrt(ByVal nMode As Integer) As Boolean
        SetDefaultZanPrt(nMode)
        If m_sZanPrinter Is Nothing Then Return False
        m_sOldDefault = New PrinterSettings().PrinterName
        Return SetDefaultPrinter(m_sZanPrinter)
    End Function

    ''' <summary>Prints the document with the program that opens it, and waits for it to finish.</summary>
    Public Sub ShellExecutePrint()
        Dim info As New ProcessStartInfo(m_sFileName) With {.Verb = "print", .UseShellExecute = True, .WindowStyle = ProcessWindowStyle.Hidden}
        Using proc As Process = Process.Start(info)
            If proc IsNot Nothing Then proc.WaitForExit(120000)
        End Using
    End Sub

    ''' <summary>Gives the user's default printer back.</summary>
    Public Sub UndoDefaultPrint()
        If Not String.IsNullOrEmpty(m_sOldDefault) Then SetDefaultPrinter(m_sOldDefault)
    End Sub

End Class
