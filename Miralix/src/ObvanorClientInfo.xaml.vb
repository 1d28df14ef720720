Imports System.Windows

''' <summary>
''' The member window of a stream: this user's own row first (a HostItem for the owner), then one
''' ClientItem per joined member. The owner grants writing and removes members from here. Every
''' member shown is kept in STREAMMEMBER, where the screen viewer and the owner lookup read it.
''' </summary>
Public Class ObvanorClientInfo

    Public frmMDI As MDIParent1forWPF
    Private m_sMyId As String
    Private m_bJoin As Boolean

    Public Sub SetOwnerHandle(ByVal hWnd As MDIParent1forWPF)
        frmMDI = hWnd
    End Sub

    ''' <summary>
    ''' usrTable is the "usrinfo" table of memberList.php (Nothing when no list is known yet);
    ''' bJoin is True when this user joined another owner's stream.
    ''' </summary>
    Public Sub SetClientInfo(ByVal usrTable As DataTable, ByVal usrId As String, ByVal usrImgPath As String, ByVal usrName As String,
                             ByVal nUserType As Integer, ByVal bJoin As Boolean, ByVal sStreamName As String)
        m_sMyId = usrId
        m_bJoin = bJoin
        Title = sStreamName
        lblStreamName.Text = sStreamName
        If Not String.IsNullOrEmpty(m_sCode) AndAlso m_sCode.Length >= 9 Then
            lblCode.Text = String.Format("{0} - {1} - {2}", m_sCode.Substring(0, 3), m_sCode.Substring(3, 3), m_sCode.Substring(6, 3))
        End If
        lstMember.Items.Clear()

        If bJoin Then
            Dim myItem As New ClientItem(Me)
            myItem.ClientID = usrId
            myItem.ClientType = nUserType
            myItem.ClientDisplayName = usrName
            myItem.imageUrl = usrImgPath
            lstMember.Items.Add(myItem)
        Else
            Dim hostItem As New HostItem(Me)
            hostItem.ClientID = usrId
            hostItem.ClientType = nUserType
            hostItem.ClientDisplayName = usrName
            hostItem.imageUrl = usrImgPath
            lstMember.Items.Add(hostItem)
            SqliteHelper.InsertStreamingMember(usrId, m_sCode, frmMDI.frmGr.GetBookId.ToString, usrName, "O", usrImgPath, JoinType)
        End If

        If usrTable IsNot Nothing Then
            Dim info As New CClientInfoNew()
            info.SetInfo(usrTable)
            AddMember(info, False)
        End If
    End Sub

    Private ReadOnly Property JoinType As Integer
        Get
            Return If(m_bJoin, UserType.JOINER, UserType.OWNER)
        End Get
    End Property

    ''' <summary>
    ''' Adds the members of the list that are not shown yet; bWrite is their writing state.
    ''' </summary>
    Public Sub AddMember(ByVal info As CClientInfoNew, ByVal bWrite As Boolean)
        For Each member As CClientInfoNew.Member In info.Members
            If MemberIDs.Contains(member.ID) Then Continue For
            Dim item As New ClientItem(Me)
            item.ClientID = member.ID
            item.ClientDisplayName = member.Name
            item.imageUrl = member.ImgPath
            item.WriteCheck = bWrite
            If Not m_bJoin Then
                item.WriteVisible = Visibility.Visible
                item.ClientKickout = Visibility.Visible
            End If
            lstMember.Items.Add(item)
            SqliteHelper.InsertStreamingMember(member.ID, m_sCode, frmMDI.frmGr.GetBookId.ToString, member.Name, member.Type, member.ImgPath, JoinType)
        Next
    End Sub

    ''' <summary>
    ''' Removes the members shown that the list no longer holds (this user's row stays).
    ''' </summary>
    Public Sub RemoveMember(ByVal info As CClientInfoNew)
        Dim current As New List(Of String)
        For Each member As CClientInfoNew.Member In info.Members
            current.Add(member.ID)
        Next
        For Each item As ClientItem In lstMember.Items.OfType(Of ClientItem)().ToList()
            If item.ClientID = m_sMyId OrElse current.Contains(item.ClientID) Then Continue For
            If item.WriteCheck Then m_nPermission = m_nPermission - 1
            lstMember.Items.Remove(item)
            SqliteHelper.DeleteStreamingMember(item.ClientID, m_sCode, JoinType)
        Next
    End Sub

    Public ReadOnly Property MemberIDs As List(Of String)
        Get
            Dim ids As New List(Of String)
            For Each item As Object In lstMember.Items
                If TypeOf item Is HostItem Then
                    ids.Add(CType(item, HostItem).ClientID)
                Else
                    ids.Add(CType(item, ClientItem).ClientID)
                End If
            Next
            Return ids
        End Get
    End Property

    ''' <summary>
    ''' The joined members that may write now.
    ''' </summary>
    Public ReadOnly Property WriteMemberIDs As List(Of String)
        Get
            Return (From item In lstMember.Items.OfType(Of ClientItem)() Where item.WriteCheck AndAlso item.ClientID <> m_sMyId Select item.ClientID).ToList()
        End Get
    End Property

    ''' <summary>
    ''' The owner gives (bWrite) or takes back writing; bNoAck asks the member not to answer.
    ''' </summary>
    Public Sub WriteAdmit_Click(ByVal usrId As String, ByVal bWrite As Boolean, ByVal bNoAck As Boolean)
        If m_bJoin OrElse frmMDI Is Nothing Then Exit Sub
        frmMDI.SendClientState(usrId, If(bWrite, UserStateAttribute.UnLockRequest, UserStateAttribute.LockRequest), If(bNoAck, CByte(254), CByte(&HFF)))
    End Sub

    ''' <summary>
    ''' The owner asks the server to log the member out (it answers the member with 160, as for a
    ''' duplicate login).
    ''' </summary>
    Public Sub Clientkickout_Click(ByVal usrId As String)
        If m_bJoin OrElse frmMDI Is Nothing OrElse usrId = m_sMyId Then Exit Sub
        frmMDI.SendBootUser(usrId)
    End Sub
End Class
