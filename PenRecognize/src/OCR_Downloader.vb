Imports System.IO
Imports System.Windows
Imports System.Threading.Thread
Imports BizCom

''' <summary>
''' Dialog that, about two seconds after it loads, downloads two resource files one after the other
''' on a BackgroundWorker. The starting thread blocks on a ManualResetEvent while each download
''' runs, and the dialog then closes with OK or Cancel.
''' </summary>
Public Class OCR_Downloader

    'Globale Variablen
    Private Const OCRWEBID As String = "<OCR_WEB_ID>"
    ''' <summary>
    ''' Sent as network credentials together with the ID on every download request.
    ''' </summary>
    Private Const OCRWEBPW As String = "<OCR_WEB_PASSWORD>"

    'Delegate-Callback für Filename
    Delegate Sub ChangeFilenameSafe(ByVal _filename As String)
    'Delegate-Callback für File Size
    Delegate Sub ChangeFileSizeSafe(ByVal length As Long)
    'Delegate-Callback für Speed
    Delegate Sub ChangeSpeedSafe(ByVal speed As Double, ByVal position As Integer, ByVal length As Long)
    'Delegate-Callback für Progressbar
    Delegate Sub ChangeProgressSafe(ByVal percent As Integer)

    'Variable für Dateiname wo die Datei gespeichert werden soll
    Private whereToSave As String
    'Wird verwendet um "ResetHandler" zurückzusetzen
    Private ResetClientDownload As System.Threading.ManualResetEvent

    'Methode um den Text in der GUI zu ändern (mit Delegate-Callback)
    Public Sub ChangeText(ByVal length As Long, ByVal position As Integer, ByVal percent As Integer, ByVal speed As Double)
        ' Each control is checked on its own. Invoke runs the update on the UI thread and blocks
        ' the worker until it finishes, so the labels are current before the next read.
        If lblFileSize.InvokeRequired = True Then
            Dim d As New ChangeFileSizeSafe(AddressOf ChangeFilSize)
            lblFileSize.Invoke(d, New Object() {length})
        Else
            ChangeFilSize(length)
        End If
        If lblSpeed.InvokeRequired = True Then
            Dim d As New ChangeSpeedSafe(AddressOf ChangeSpeed)
            lblSpeed.Invoke(d, New Object() {speed, position, length})
        Else
            ChangeSpeed(speed, position, length)
        End If
        If ProgressBar1.InvokeRequired = True Then
            Dim d As New ChangeProgressSafe(AddressOf ChangeProgress)
            ProgressBar1.Invoke(d, New Object() {percent})
        Else
            ChangeProgress(percent)
        End If
    End Sub
    Private Sub ChangeFilename(ByVal _filename As String)
        lblFileName.Text = String.Format("Downloading : {0}", _filename)
    End Sub
    Private Sub ChangeFilSize(ByVal length As Long)
        ' Bytes are shown as kilobytes rounded to two places, e.g. 1536000 bytes gives 1500 KB.
        lblFileSize.Text = String.Format("File Size : {0} KB", Math.Round(length / 1024, 2))
    End Sub
    Private Sub ChangeSpeed(ByVal speed As Double, ByVal position As Integer, ByVal length As Long)
        ' -1 is the speed value until the first five reads have been timed.
        If speed = -1 Then
            lblSpeed.Text = "Downloaded : Calculating..."
        Else
            lblSpeed.Text = String.Format("Downloaded : {0} KB of {1} KB ({2} KB/s)", Math.Round(position / 1024, 2), Math.Round(length / 1024, 2), Math.Round(speed / 1024, 2))
        End If
    End Sub
    Private Sub ChangeProgress(ByVal percent As Integer)
        ProgressBar1.Value = percent
    End Sub

    ' ocr resource download worker

    Public Sub DownloadOCR_Resource(ByVal sTextResource As String, ByVal sCurResource As String)

        System.Windows.Forms.Application.DoEvents()
        ' A fresh event for this run: BackgroundWorker_Set waits on it, and the worker or
        ' DownloadComplete sets it when a download ends.
        ResetClientDownload = New System.Threading.ManualResetEvent(False)

        Try

            ' Both target files are removed up front. A locked file is only logged and the
            ' download still goes ahead, because DoWork deletes it again before writing.
            If File.Exists(sTextResource) Then
                File.Delete(sTextResource)
            End If

            If File.Exists(sCurResource) Then
                File.Delete(sCurResource)
            End If

        Catch ex As Exception
            Console.WriteLine("OCR resource file delete err - used handle")
        End Try

        ' Downloads run strictly in order, so a failed first download skips the second. Closing
        ' goes through Invoke because this method is reached from the timer's Elapsed handler, not
        ' the UI thread.
        If Not BackgroundWorker_Set(sTextResource) Then
            Me.Invoke(Sub()
                          Me.DialogResult = Windows.Forms.DialogResult.Cancel
                          Me.Close()
                      End Sub)
            Exit Sub
        End If

        If Not BackgroundWorker_Set(sCurResource) Then
            Me.Invoke(Sub()
                          Me.DialogResult = Windows.Forms.DialogResult.Cancel
                          Me.Close()
                      End Sub)
            Exit Sub
        End If

        ResetClientDownload.Dispose()
        ResetClientDownload = Nothing

        Me.Invoke(Sub()
                      Me.DialogResult = Windows.Forms.DialogResult.OK
                      Me.Close()
                  End Sub)

    End Sub


    ' The worker keeps its cancelled state here: the BackgroundWorker clears CancellationPending once the worker
    ' has ended, which can be before the waiter below reads it.
    Private bCancel As Boolean

    ''' <summary>
    ''' Starts one download on a new worker and blocks until the event is set, then resets it so the
    ''' next call waits again. Returns True only if the worker left bCancel False. It must not run
    ''' on the UI thread, because DownloadComplete, which sets the event on success, is queued to
    ''' that thread with BeginInvoke.
    ''' </summary>
    Public Function BackgroundWorker_Set(ByVal sResource As String)

        bCancel = False

        BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        BackgroundWorker1.WorkerSupportsCancellation = True

        BackgroundWorker1.RunWorkerAsync(sResource)

        ResetClientDownload.WaitOne()
        ResetClientDownload.Reset()

        BackgroundWorker1.Dispose()
        BackgroundWorker1 = Nothing

        Return Not bCancel

    End Function
    Private WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker

    'Variablen für BackgroundWorker

    Private m_textResource As String
    ''' <summary>
    ''' The two target paths from the constructor, handed to DownloadOCR_Resource when the timer
    ''' fires.
    ''' </summary>
    Private m_curResource As String

    'Timer

    Private WithEvents startTimer As Timers.Timer
    ''' <summary>
    ''' Counts timer ticks before the download starts.
    ''' </summary>
    Private nTimeCount As Integer = 0

    ''' <summary>
    ''' Runs on the worker thread for the single path in e.Argument. Every exit path must set
    ''' ResetClientDownload, either directly or through DownloadComplete, or BackgroundWorker_Set
    ''' waits forever.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim sResource As String = CType(e.Argument, String)

        Dim stopWatch As Stopwatch
        Dim request As System.Net.HttpWebRequest = Nothing
        Dim response As System.Net.HttpWebResponse = Nothing

        Dim filestream As FileStream = Nothing
        request = Nothing
        Dim tries As Integer = 0
        Dim bContect As Boolean = False

        ' The download host is the setting OCRDownloadHost beside the proxy settings.
        Dim sHost As String = "downloads.example"
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        ' When the key can't be opened, the built-in default host is kept.
        If GetRegistryKey(regWord, True) Then
            sHost = CStr(regWord.GetValue("OCRDownloadHost", sHost))
            regWord.Close()
        End If

        ' tries is checked before it is incremented, so there are four attempts, each with a 3 s
        ' timeout and 500 ms pauses between them, before the user is told and the worker gives up.
        While Not bContect
            Try
                ' The URL ends with the resource's parent folder name and file name, e.g.
                ' C:\ocr\eng\text.dat gives .../hwr/eng/text.dat.
                request = System.Net.WebRequest.Create(String.Format("http://{0}/download/ios/hwr/{1}/{2}", sHost, IO.Path.GetFileName(IO.Path.GetDirectoryName(sResource)), IO.Path.GetFileName(sResource)))
                SetProxy(request)
                request.Credentials = New Net.NetworkCredential(OCRWEBID, OCRWEBPW)
                request.Timeout = 3000
                response = request.GetResponse
                bContect = True
            Catch ex As Exception
                If tries = 3 Then
                    MsgBox(CBizCom.PSMGetString(1219), MsgBoxStyle.SystemModal, "Miralix")
                    BackgroundWorker1.CancelAsync()
                    bCancel = True
                    ' Sets the event directly, because DownloadComplete is not called on this
                    ' path.
                    ResetClientDownload.Set()
                    Exit Sub
                End If
                Sleep(500)
            End Try
            tries += 1
        End While

        Dim d As New DownloadCompleteSafe(AddressOf DownloadComplete)
        ' ContentLength drives the percentage and the final size check.
        Dim length As Long = response.ContentLength

        ' Text Info
        Call ChangeText(length, 0, 0, 0)

        If lblFileName.InvokeRequired Then
            Dim i As New ChangeFilenameSafe(AddressOf ChangeFilename)
            lblFileName.Invoke(i, New Object() {IO.Path.GetFileName(sResource)})
        Else
            Call ChangeFilename(IO.Path.GetFileName(sResource))
        End If

        Try
            ' montior folder
            If Not Directory.Exists(IO.Path.GetDirectoryName(sResource)) Then
                Directory.CreateDirectory(IO.Path.GetDirectoryName(sResource))
            End If

            ' Delete local resource
            If File.Exists(sResource) Then
                File.Delete(sResource)
                ' Waits a second after deleting before the same path is recreated.
                Sleep(1000)
            End If

            filestream = New FileStream(sResource, FileMode.Create)

        Catch ex As Exception
            ' Any failure creating the folder or the file ends this download as cancelled.
            BackgroundWorker1.CancelAsync()
            bCancel = True
            ResetClientDownload.Set()
            Return
        End Try

        stopWatch = New Stopwatch()
        Dim readSize As Integer
        Dim position As Integer = 0
        Dim speed As Double = -1
        Dim i2 As Integer = 0
        Dim buffer(4095) As Byte

        While True
            ' The stopwatch runs only around the cancel check, read, progress update and write, so
            ' the speed leaves out the counter and buffer-clearing steps.
            stopWatch.Start()
            If BackgroundWorker1.CancellationPending Then
                ' A pending cancel is reported through DownloadComplete, which sets the event.
                Me.BeginInvoke(d, New Object() {True})
                stopWatch.Stop()
                Exit Sub
            End If
            Try
                readSize = response.GetResponseStream.Read(buffer, 0, 4096)
                If readSize = 0 Then
                    stopWatch.Stop()
                    Exit While
                End If
                position += readSize
                ' e.g. 8192 of 16384 bytes gives 50.
                Dim percent As Integer = CInt(position / length * 100)
                ChangeText(length, position, percent, speed)
                filestream.Write(buffer, 0, readSize)
                stopWatch.Stop()
            Catch ex As IO.IOException
                Console.WriteLine("OCR file stream IO error")
                Exit While

            Catch ex As Exception
                Console.WriteLine("OCR file download error - " + ex.Message)
                Exit While

            End Try
            i2 = i2 + 1
            ' Every five reads the speed is recalculated as if 20 KB had been read. For example,
            ' five reads timed at 200 ms give 20480 / 0.2 = 102400 B/s, shown as 100 KB/s.
            If i2 >= 5 Then
                speed = 20 * 1024 / (stopWatch.ElapsedMilliseconds / 1000)
                stopWatch.Reset()
                i2 = 0
            End If
            Array.Clear(buffer, 0, 4096)
        End While

        ' Shows 100 percent even when the loop ended on an error; the size check below decides the
        ' outcome.
        Call ChangeText(length, position, 100, speed)

        Try
            response.GetResponseStream.Close()
        Catch ex As Exception
            Console.WriteLine("OCR file stream close error")
        End Try

        'Hier wird überprüft ob die geladene Datei die ganze Größe hat
        If filestream.Length <> length Then
            ' CancelAsync makes CancellationPending True below, so a short file is deleted and
            ' reported as cancelled.
            BackgroundWorker1.CancelAsync()
            bCancel = True
        End If

        filestream.Close()

        ' bContect is already True by this point, so the outcome depends on CancellationPending.
        If BackgroundWorker1.CancellationPending Or Not bContect Then
            File.Delete(sResource)
            Me.BeginInvoke(d, New Object() {True})
        Else
            Me.BeginInvoke(d, New Object() {False})
        End If

    End Sub

    'Delegate-Callback für Downloadcomlete
    Delegate Sub DownloadCompleteSafe(ByVal cancelled As Boolean)
    'Methode die aufgerufen wird nachdem der Download beendet wurde
    Public Sub DownloadComplete(ByVal bCancelled As Boolean)
        ' Runs on the UI thread via BeginInvoke. The event is set last, so BackgroundWorker_Set
        ' resumes only after the labels show the result.
        If bCancelled Then
            Me.lblSpeed.Text = "Cancelled"
            Console.WriteLine("Download abored")
        Else
            Call ChangeProgress(100)
            Me.lblSpeed.Text = "Successfully downloaded"
            Console.WriteLine("Successfully downloaded!")
        End If
        ResetClientDownload.Set()
    End Sub

    ''' <summary>
    ''' Stores the two target paths for the timer to use later, and ties the dialog to the calling
    ''' form as its owner.
    ''' </summary>
    Public Sub New(ByVal ownerForm As Form, ByVal sTextResource As String, ByVal sCurResource As String)
        Me.InitializeComponent()
        Me.Owner = ownerForm
        m_textResource = sTextResource
        m_curResource = sCurResource
    End Sub

    Private Sub OCR_Downloader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ProgressBar1.Width = ClientSize.Width - 10
        System.Windows.Forms.Application.DoEvents()

        ' A Timers.Timer raises Elapsed on a pool thread, so the download and its blocking waits
        ' run off the UI thread.
        startTimer = New Timers.Timer
        startTimer.Interval = 500

        startTimer.Start()

    End Sub

    Private Sub startTimer_Ticks(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles startTimer.Elapsed

        ' nTimeCount reaches 3 on the fourth tick, so the download starts about two seconds after
        ' load.
        If nTimeCount = 3 Then
            startTimer.Stop()
            DownloadOCR_Resource(m_textResource, m_curResource)
        End If

        nTimeCount += 1

    End Sub

End Class
