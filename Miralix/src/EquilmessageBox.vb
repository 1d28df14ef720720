' Hosts the ObvanorMessage WPF control in a Windows Forms dialog that shows either a new-device
' notice or a delete-memory notice, chosen by the state given to the constructor. The constructor
' only stores the title and state and subscribes to the control's DialogResultValue event. Load
' then fetches localized strings and fills the control's title, message, button captions and
' checkbox. A button in the control closes the form with its DialogResult, and the checkbox writes
' its setting to a shared flag and the registry.
Imports System.Windows.Forms.Integration
Imports System.Windows.UIElement
Imports System.Windows
Imports System.Windows.Forms
Imports BizCom

''' <summary>
''' New-device or delete-memory notice. DialogResult is OK for ObvanorMsg's import button and Cancel
''' for its OK button.
''' </summary>
Public Class EquilmessageBox

    Private sNewTitle As String
    Private sDelTitle As String
    Private sNewMessage As String
    Private sDelMessage As String

    Private sTitle As String
    Private nMessageStyle As MsgBoxState

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or &H20
            Return cp
        End Get
    End Property

    Private Sub EquilmessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        sNewTitle = CBizCom.PSMGetString(1420)
        sDelTitle = CBizCom.PSMGetString(1163)
        sNewMessage = CBizCom.PSMGetString(1240)
        ' Model code 4 puts the SmartMarker name into the [STR] placeholder, and every other code
        ' puts in SmartPen.
        If ObvanorModelCode = 4 Then
            sNewMessage = sNewMessage.Replace("[STR]", "Obvanor SmartMarker")
        Else
            sNewMessage = sNewMessage.Replace("[STR]", "Obvanor SmartPen")
        End If


        sDelMessage = CBizCom.PSMGetString(1247)

        ' Must come after the strings above are loaded, since GetTitle and GetMessage read those
        ' fields.
        ObvanorMsg.SetTitle = GetTitle(sTitle, nMessageStyle)
        ObvanorMsg.SetMessage = GetMessage(nMessageStyle)

    End Sub


    Public Sub New(ByVal sMsg As String, ByVal nMsgBoxState As Integer, ByVal _parent As System.Windows.Forms.Form)
        InitializeComponent()
        Me.Owner = _parent

        sTitle = sMsg
        nMessageStyle = nMsgBoxState

        AddHandler ObvanorMsg.DialogResultValue, AddressOf Import_Result
    End Sub

    Protected Sub Import_Result(ByVal bImport As Boolean)
        If bImport = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' For a state other than MSG_NEW or MSG_DEL, the caller's sMsg is returned unchanged, so the
    ''' title passed to the constructor is only a fallback.
    ''' </summary>
    Private Function GetTitle(ByVal sMsg As String, ByVal nMsgBoxState As MsgBoxState) As String
        Select Case nMsgBoxState
            Case MsgBoxState.MSG_NEW
                sMsg = sNewTitle
            Case MsgBoxState.MSG_DEL
                sMsg = sDelTitle
        End Select

        Return sMsg
    End Function

    ''' <summary>
    ''' Also sets the button captions and checkbox for the state. An unknown state returns an empty
    ''' message and leaves those controls as designed.
    ''' </summary>
    Private Function GetMessage(ByVal nMsgBoxState As MsgBoxState) As String
        Dim sMsg As String = String.Empty
        Select Case nMsgBoxState
            Case MsgBoxState.MSG_NEW
                sMsg = sNewMessage
                ObvanorMsg.SetOKButton = CBizCom.PSMGetString(1134)
                ObvanorMsg.SetImportButton = CBizCom.PSMGetString(1199)
                ' If this changes Checked, CheckedChanged fires and writes the same value back to
                ' the flag and the registry.
                chkNewAlret.Checked = bDIAlert
                chkNewAlret.Text = CBizCom.PSMGetString(1248)
                ' Hidden for the new-device notice, so bDIAlert cannot be changed from this form.
                chkNewAlret.Visible = False
            Case MsgBoxState.MSG_DEL
                sMsg = sDelMessage
                ObvanorMsg.SetOKButton = CBizCom.PSMGetString(1030)
                ObvanorMsg.SetImportButton = CBizCom.PSMGetString(1163)
                chkNewAlret.Checked = bDIDeleteMemory
                chkNewAlret.Text = CBizCom.PSMGetString(1250)
                chkNewAlret.Visible = True

        End Select
        Return sMsg
    End Function

    Private Sub chkNewAlret_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNewAlret.CheckedChanged
        Select Case nMessageStyle
            Case MsgBoxState.MSG_NEW
                bDIAlert = chkNewAlret.Checked
                SetRegistryKey("DIAlert", bDIAlert)
            Case MsgBoxState.MSG_DEL
                bDIDeleteMemory = chkNewAlret.Checked
                SetRegistryKey("DIDeleteMemory", bDIDeleteMemory)
        End Select
    End Sub

End Class
