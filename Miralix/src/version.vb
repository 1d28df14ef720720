' Shows a dialog that compares this application's version with a server version string passed to
' the constructor and reports whether a newer one exists. When the server version is higher, the
' load handler fetches release-note text over HTTP and leaves the accept button usable. Otherwise
' it shows an up-to-date message and disables accept. The result of the comparison is stored in
' bLatest for the accept handler. The caller reads DialogResult and m_bCheckVersion after the form
' closes.
Imports System
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Security.Policy
Imports System.IO.Path


Public NotInheritable Class version

    Private m_bCheck As Boolean = False
    ''' <summary>
    ''' Seeds CheckBox1 when the form loads and is then kept in step by CheckedChanged, so the
    ''' caller should set it before showing the form and read it after closing.
    ''' </summary>
    Public m_bCheckVersion As Boolean = False
    ''' <summary>
    ''' Dotted numeric version from the server, such as "2.3.7"; Nothing or empty makes
    ''' CompareVersion return False.
    ''' </summary>
    Public m_vServer As String = String.Empty

    Public Sub New(ByVal _ver As String)
        MyBase.New()

        InitializeComponent()

        m_vServer = _ver
    End Sub

    Private Sub version_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ProductName As String

        If My.Application.Info.Title <> "" Then
            ProductName = My.Application.Info.Title
        Else
            ProductName = GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' Each control keeps its designer font size but takes the family from GetLocaleFont(1),
        ' measured in pixels; captions come from PSMGetString by id.
        CurrentVersionTitle.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), CurrentVersionTitle.Font.Size, Drawing.GraphicsUnit.Pixel)
        CurrentVersionTitle.Text = BizCom.CBizCom.PSMGetString(1103) + " : "
        ServerVersionTitle.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), ServerVersionTitle.Font.Size, Drawing.GraphicsUnit.Pixel)
        ServerVersionTitle.Text = BizCom.CBizCom.PSMGetString(1104) + " : "

        CurrentVersion.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), CurrentVersion.Font.Size, Drawing.GraphicsUnit.Pixel)
        CurrentVersion.Text = BizCom.CBizCom.GetAppVersionString()

        ServerVersion.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), ServerVersion.Font.Size, Drawing.GraphicsUnit.Pixel)
        ServerVersion.Text = m_vServer

        CheckBox1.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), CheckBox1.Font.Size, Drawing.GraphicsUnit.Pixel)
        CheckBox1.Text = BizCom.CBizCom.PSMGetString(1107)
        CheckBox1.Checked = m_bCheckVersion

        btnAccept.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), btnAccept.Font.Size, Drawing.GraphicsUnit.Pixel)
        btnAccept.Text = BizCom.CBizCom.PSMGetString(1045)

        Label1.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), Label1.Font.Size, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Pixel)
        lblReleaseNote.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), lblReleaseNote.Font.Size, Drawing.GraphicsUnit.Pixel)

        ' The True branch means the server has a newer version than the running assembly.
        If CompareVersion() Then        '서버 버전 업데이트
            btnExit.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), btnExit.Font.Size, Drawing.GraphicsUnit.Pixel)
            btnExit.Text = BizCom.CBizCom.PSMGetString(1134)

            Label1.Visible = True
            Label1.Text = BizCom.CBizCom.PSMGetString(1419).Replace("[VERSION]", m_vServer)

            Dim strURL As String
            strURL = "http://www.vendor.example/obvanor/releasenote.asp?os=win&&ver=11&&lang=" & BizCom.CBizCom.GetLocaleId().ToString()

            '=========================== 릴리즈 노트
            lblReleaseNote.Visible = True
            ' Cleared before the download so that a failed request leaves the label blank rather
            ' than showing stale text.
            lblReleaseNote.Text = ""

            ' Any exception from opening or reading the stream is dropped, so the dialog still
            ' opens without release notes; the Using blocks dispose the reader and client either
            ' way.
            Try
                Using client As New Module_Network.WebClient()
                    Using Reader As New StreamReader(client.OpenRead(strURL))
                        lblReleaseNote.Text = Reader.ReadToEnd().Trim()
                    End Using
                End Using
            Catch ex As Exception

            End Try

            ' Recorded for btnAccept_Click, which is the only reader of this flag.
            bLatest = False
        Else
            btnExit.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), btnExit.Font.Size, Drawing.GraphicsUnit.Pixel)
            btnExit.Text = BizCom.CBizCom.PSMGetString(1030)

            Label1.Visible = True
            Label1.Text = BizCom.CBizCom.PSMGetString(1105)

            lblReleaseNote.Visible = False
            bLatest = True
            btnAccept.Enabled = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        m_bCheckVersion = CheckBox1.Checked
    End Sub

    ''' <summary>
    ''' Walks the dot-separated parts in order: major and minor decide as soon as they differ, build
    ''' counts only if higher, and any fourth part is ignored. Example: app 2.3.5 against "2.3.7"
    ''' gives True because 7 &gt; 5; against "2.2.9" it gives False at minor; against "2.3" the loop
    ''' ends and gives False.
    ''' </summary>
    Public Function CompareVersion() As Boolean
        If m_vServer Is Nothing OrElse m_vServer.Equals("") Then
            CompareVersion = False
            Exit Function
        End If

        Dim vers() As String = m_vServer.Split(".")
        Dim sver As String
        Dim idx As Integer = Nothing
        Dim nLen As Integer = Nothing

        idx = 0
        For Each sver In vers
            ' Each part is parsed as a decimal and then converted, so a fractional part is rounded
            ' to an integer.
            nLen = Convert.ToInt32(Convert.ToDecimal(sver))

            Select Case idx
                Case 0
                    If nLen > My.Application.Info.Version.Major Then
                        CompareVersion = True
                        Exit Function
                    ElseIf nLen < My.Application.Info.Version.Major Then
                        CompareVersion = False
                        Exit Function
                    End If
                Case 1
                    If nLen > My.Application.Info.Version.Minor Then
                        CompareVersion = True
                        Exit Function
                    ElseIf nLen < My.Application.Info.Version.Minor Then
                        CompareVersion = False
                        Exit Function
                    End If
                Case 2
                    If nLen > My.Application.Info.Version.Build Then
                        CompareVersion = True
                        Exit Function
                    End If
            End Select

            idx = idx + 1
        Next
        ' Reached when all compared parts are equal or the server string has fewer parts.
        CompareVersion = False
        Exit Function

    End Function

    Private bLatest As Boolean = False

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' A second guard in addition to disabling the button: with no newer version, a message is
        ' shown and the dialog stays open.
        If bLatest = True Then
            MsgBox(BizCom.CBizCom.PSMGetString(1105))
            Exit Sub
        End If

        ' OK tells the code that opened the dialog that the user accepted the newer version.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Closes with Cancel in both branches; only the button caption differs.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
