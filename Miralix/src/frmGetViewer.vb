''' <summary>
''' Keeps a grid of per-user tiles, each a picture box over a checkbox caption, with each tile
''' showing an image from a url. ShowMemberGetView either opens a modal full-size viewer or updates
''' or creates the tile for a user id, which GetMemberInfo finds in m_MemberList. It then lays out
''' every tile again through btnRefresh_Click. A tile click, Close and Get all forward to the parent
''' window.
''' </summary>
Public Class frmGetViewer

    ''' <summary>
    ''' Owning window, used by the click, Close and Get handlers, so it must be assigned before they
    ''' run.
    ''' </summary>
    Public m_MDI As MDIParent1forWPF
    ''' <summary>
    ''' Tiles in insertion order, which is also their layout order, with one entry per user id
    ''' because existing entries are reused.
    ''' </summary>
    Public m_MemberList As New ArrayList

    Public Sub ShowMemberGetView(ByVal usrId As String, ByVal url As String, ByVal bFullScreen As Boolean)
        If bFullScreen = True Then
            Dim fullview As New frmGetFullViewer
            fullview.url = url
            fullview.ShowDialog()
        Else
            Dim bExist As Boolean = False
            Dim mgi As memberGetViewItem
            ' An existing tile only takes the new url and reloads its picture; its name and
            ' caption stay as first built.
            mgi = GetMemberInfo(usrId)
            If Not mgi Is Nothing Then
                bExist = True
            Else
                bExist = False
            End If

            If bExist = True Then
                mgi.memberURL = url
                mgi.memberId = usrId
                mgi.pic.ImageLocation = url
            Else
                mgi = New memberGetViewItem
                mgi.memberURL = url
                mgi.memberId = usrId
                ' Name and image path come from the first matching local row; with no row both
                ' stay unset, so the caption is empty.
                Dim tbl As DataTable = SqliteHelper.SelectStreamingMemberInfo(m_sCode, 0, usrId)
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    mgi.memberName = CStr(tbl.Rows(0).Item("usrname"))
                    mgi.memberImage = CStr(tbl.Rows(0).Item("usrimgpath"))
                End If
                mgi.pic = New PictureBox
                mgi.pic.BackColor = Color.White
                mgi.pic.BorderStyle = BorderStyle.Fixed3D
                mgi.pic.BackgroundImageLayout = ImageLayout.Center
                ' A null url falls back to the stored member image, and with neither the bundled
                ' placeholder is shown as background; an empty but non-null url still takes the
                ' url branch.
                If (url Is Nothing) And (Not String.IsNullOrEmpty(mgi.memberImage) = True) Then
                    mgi.pic.BackgroundImage = Nothing
                    mgi.pic.ImageLocation = mgi.memberImage
                ElseIf Not url Is Nothing Then
                    mgi.pic.BackgroundImage = Nothing
                    mgi.pic.ImageLocation = url
                Else
                    mgi.pic.BackgroundImage = My.Resources.st_log_pic
                End If
                ' The tag carries the user id back to PIC_MouseClicked.
                mgi.pic.Tag = mgi.memberId
                mgi.pic.Cursor = Cursors.Hand
                mgi.lbl = New CheckBox
                mgi.lbl.BackColor = Color.White
                mgi.lbl.Text = mgi.memberName
                mgi.lbl.TextAlign = ContentAlignment.MiddleCenter

                ' Only the picture reacts to clicks; the checkbox caption gets no handler here.
                AddHandler mgi.pic.MouseClick, AddressOf PIC_MouseClicked

                m_MemberList.Add(mgi)
                Me.Controls.Add(mgi.pic)
                Me.Controls.Add(mgi.lbl)
            End If

            ' Lays out all tiles again after any add or update, passing no sender or args.
            btnRefresh_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Linear search by id; Nothing means the caller must create a new tile.
    ''' </summary>
    Public Function GetMemberInfo(ByVal usrId As String) As memberGetViewItem
        For Each mgi As memberGetViewItem In m_MemberList
            If mgi.memberId = usrId Then
                Return mgi
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the user id back from the clicked picture's tag and asks the parent for that user's
    ''' full view.
    ''' </summary>
    Private Sub PIC_MouseClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pic As PictureBox = CType(sender, PictureBox)
        Dim usrId As String = CStr(pic.Tag)
        m_MDI.SendUserScreenRequestFull(usrId)
    End Sub


    ''' <summary>
    ''' Places 280-pixel square pictures with a 20-pixel caption beneath, six per row at a 290-pixel
    ''' step, with rows 310 pixels apart; no tile is ever removed.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim memberSum As Integer = m_MemberList.Count

        Dim mgi As memberGetViewItem
        Dim total_x As Integer = 0
        Dim x As Integer = 0
        Dim y As Integer = 0

        Dim i As Integer = 0
        For Each mgi In m_MemberList
            mgi.pic.Location = New Point(10 + x, 10 + y)
            mgi.pic.Size = New Size(280, 280)
            mgi.lbl.Location = New Point(10 + x, 10 + y + 280)
            mgi.lbl.Size = New Size(280, 20)
            ' After the sixth tile the column resets to 10 instead of 0, so tiles 1 to 6 sit at X
            ' 10, 300, …, 1460 and tile 7 sits at (20, 320).
            If i > 4 Then
                x = 10
                y += 310
                i = 0
            Else
                x += 290
                i += 1
            End If

            total_x += 0

            mgi.pic.Refresh()
            mgi.lbl.Refresh()
        Next

    End Sub

    ''' <summary>
    ''' Hiding is left to the parent window; this form is not closed here.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        m_MDI.HideGetViewer()
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

    End Sub

    ''' <summary>
    ''' Hands the request to the parent window.
    ''' </summary>
    Private Sub btmGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmGet.Click
        m_MDI.SendUserScreenRequest()
    End Sub

End Class
