''' <summary>
''' Asks for a book name (new book, save, save as, rename). The title is the PSM string nTitleId;
''' the box starts with m_szDefaultName, and GetBookname gives the typed name without characters
''' that a file name cannot hold, or the default when nothing usable was typed.
''' </summary>
Public Class dropboxFileName
    Inherits System.Windows.Forms.Form

    Public m_szDefaultName As String = String.Empty
    ''' <summary>
    ''' Set when the book is one of the BroadCasts folder.
    ''' </summary>
    Public m_bBroadcast As Boolean = False
    Private m_frmMDI As MDIParent1forWPF
    Private WithEvents txtName As New TextBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New(ByVal nTitleId As Integer, ByVal frmMDI As MDIParent1forWPF)
        m_frmMDI = frmMDI
        Text = CBizCom.PSMGetString(nTitleId)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(320, 80)
        txtName.SetBounds(12, 12, 296, 24)
        txtName.MaxLength = 100
        btnOK.SetBounds(152, 46, 75, 24)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnCancel.SetBounds(233, 46, 75, 24)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {txtName, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub dropboxFileName_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        txtName.Text = m_szDefaultName
        txtName.SelectAll()
    End Sub

    Public Function GetBookname() As String
        Dim szName As String = String.Concat(txtName.Text.Where(Function(ch) Not IO.Path.GetInvalidFileNameChars().Contains(ch) AndAlso ch <> "\"c AndAlso ch <> "/"c)).Trim()
        Return If(String.IsNullOrEmpty(szName), m_szDefaultName, szName)
    End Function
End Class
