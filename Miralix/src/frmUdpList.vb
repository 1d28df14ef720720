''' <summary>
''' Lists servers reported over UDP and returns the chosen server's IP, name, port and type through
''' public fields. Load builds a four-column list, calls KillPrivateServer and starts a UDP call
''' with this form's window handle. Results come back as window messages, which WndProc unpacks and
''' passes to AddList. OK copies the selected row into the fields, and Cancel or closing the form
''' calls EndUDPCall.
''' </summary>
Public Class frmUdpList

    Public sIP As String
    Public sName As String
    Public sPort As String
    Public sType As String

    ''' <summary>
    ''' When this is 100, reports whose LParam is zero are left out of the list.
    ''' </summary>
    Public m_UserType As Integer

    Public Sub AddList(ByVal ip As String, ByVal name As String, ByVal port As String, ByVal svrType As Integer)
        Dim items(3) As String
        items(0) = ip
        items(1) = name
        items(2) = port
        ' The type goes in the fourth column, which Load sets to zero width, so each row keeps it
        ' without showing it.
        items(3) = svrType
        Dim ListItem As New ListViewItem(items)

        Me.lwUdp.Items.Add(ListItem)
        ' Selection moves to the row just added, so the newest server is preselected.
        Me.lwUdp.SelectedItems.Clear()

        Me.lwUdp.Items(Me.lwUdp.Items.Count - 1).Selected = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.lwUdp.SelectedItems.Count > 0 Then
            Me.sIP = Me.lwUdp.SelectedItems(0).Text.Trim()
            Me.sName = Me.lwUdp.SelectedItems(0).SubItems(1).Text.Trim()
            Me.sPort = Me.lwUdp.SelectedItems(0).SubItems(2).Text.Trim()
            Me.sType = Me.lwUdp.SelectedItems(0).SubItems(3).Text.Trim()
            ' A row with an empty port falls back to PrivateServerWebPort; with no row selected,
            ' OK does nothing and the dialog stays open.
            If String.IsNullOrEmpty(sPort) Then
                Me.sPort = PrivateServerWebPort
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If


    End Sub

    Private Sub frmUdpList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        EndUDPCall()
    End Sub

    Private Sub frmUdpList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.lwUdp.View = View.Details
        Dim ColumnHdr1 As New ColumnHeader
        With ColumnHdr1
            .Text = "IP " & BizCom.CBizCom.PSMGetString(1067)
        End With

        Dim ColumnHdr2 As New ColumnHeader
        With ColumnHdr2
            .Text = BizCom.CBizCom.PSMGetString(1064)
        End With

        Dim ColumnHdr3 As New ColumnHeader
        With ColumnHdr3
            .Text = BizCom.CBizCom.PSMGetString(1568)
        End With

        Dim ColumnHdr4 As New ColumnHeader
        With ColumnHdr4
            .Text = "Type"
        End With

        Me.lwUdp.Columns.Add(ColumnHdr1)
        Me.lwUdp.Columns.Add(ColumnHdr2)
        Me.lwUdp.Columns.Add(ColumnHdr3)
        Me.lwUdp.Columns.Add(ColumnHdr4)
        Me.lwUdp.GridLines = True

        Me.lwUdp.Columns(0).TextAlign = HorizontalAlignment.Center
        Me.lwUdp.Columns(1).TextAlign = HorizontalAlignment.Center
        Me.lwUdp.Columns(2).TextAlign = HorizontalAlignment.Center

        Me.lwUdp.FullRowSelect = True
        Me.lwUdp.MultiSelect = False
        Me.lwUdp.Columns(3).Width = 0

        Me.lwUdp.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)

        ' The widths are shares of the list width: at 500 pixels the columns get 200, 200 and 100.
        Me.lwUdp.Columns(0).Width = CInt(lwUdp.Width * 0.4)
        Me.lwUdp.Columns(1).Width = CInt(lwUdp.Width * 0.4)
        Me.lwUdp.Columns(2).Width = CInt(lwUdp.Width * 0.2)

        KillPrivateServer()

        ' This clears the list and starts the UDP call with this form's handle, so replies reach
        ' WndProc.
        btnRefresh_Click(Nothing, Nothing)

        LoadLoop()
    End Sub

    Public Sub LoadLoop()
        btnOK.Text = BizCom.CBizCom.PSMGetString(1029)
        btnCancel.Text = BizCom.CBizCom.PSMGetString(1030)
        Text = BizCom.CBizCom.PSMGetString(1570)
        btnRefresh.Text = BizCom.CBizCom.PSMGetString(1417)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case 3072
            Case 3073
                ' WParam points to a 92-byte record with the port in bytes 0-7, the name in 8-71
                ' and the IP in 72-91; LParam holds the server type.
                Dim udp2 As Byte() = New Byte(92) {}
                System.Runtime.InteropServices.Marshal.Copy(m.WParam, udp2, 0, 92)

                Dim newudp As New UDPData3
                newudp.initialze()

                Buffer.BlockCopy(udp2, 0, newudp.Port, 0, 8)
                Buffer.BlockCopy(udp2, 8, newudp.Name, 0, 64)
                Buffer.BlockCopy(udp2, 72, newudp.Ip, 0, 20)

                Dim sIP As String = BizCom.CBizCom.TrimCutString(newudp.Ip)
                Dim sName As String = BizCom.CBizCom.TrimCutString(newudp.Name)
                Dim sPort As String = BizCom.CBizCom.TrimCutString(newudp.Port)

                If Me.m_UserType = 100 And m.LParam = IntPtr.Zero Then
                    Exit Select
                End If

                AddList(sIP, sName, sPort, CInt(m.LParam))
            Case 3074
                MsgBox("WM_STREAMUDP_ERROR")
        End Select

        ' Every message, including the ones handled above, still goes to the base handler.
        MyBase.WndProc(m)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        EndUDPCall()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Old rows are removed first, so the list shows only replies to the new call.
        Me.lwUdp.Items.Clear()

        Dim h As IntPtr = Me.Handle
        StartUDPCall(h)
    End Sub
End Class
