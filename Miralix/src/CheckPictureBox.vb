''' <summary>
''' One book in frmSyncFileList: its cover and a check box with its name. Clicking the cover toggles the check.
''' </summary>
Public Class CheckPictureBox
    Inherits System.Windows.Forms.UserControl

    Public m_bEvernote As Boolean
    Public m_sBookFilePath As String
    Public m_sBookId As String

    Friend WithEvents picCover As New PictureBox
    Friend WithEvents chkBook As New CheckBox

    ''' <summary>
    ''' Lays out a fixed 110x150 control with the cover zoomed into 80x110 at the top and the book
    ''' name on the check box below. The Evernote flag, path and id are only stored.
    ''' </summary>
    Sub New(ByVal bEvernote As Boolean, ByVal sBookName As String, ByVal imgCover As Image, ByVal sBookFilePath As String, ByVal sBookId As String)
        m_bEvernote = bEvernote
        m_sBookFilePath = sBookFilePath
        m_sBookId = sBookId
        Me.Size = New Size(110, 150)
        picCover.SetBounds(15, 5, 80, 110)
        picCover.SizeMode = PictureBoxSizeMode.Zoom
        picCover.Image = imgCover
        chkBook.SetBounds(5, 120, 100, 24)
        chkBook.Text = sBookName
        Me.Controls.AddRange(New Control() {picCover, chkBook})
    End Sub

    ''' <summary>
    ''' Reads and writes chkBook directly, so the check box is the only place the state is kept.
    ''' </summary>
    Public Property Checked As Boolean
        Get
            Return chkBook.Checked
        End Get
        Set(value As Boolean)
            chkBook.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The toggle goes through chkBook, so a cover click and a check box click leave the same
    ''' state.
    ''' </summary>
    Private Sub picCover_Click(sender As Object, e As EventArgs) Handles picCover.Click
        chkBook.Checked = Not chkBook.Checked
    End Sub
End Class
