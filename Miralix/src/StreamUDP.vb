' Listens for UDP datagrams on a port taken from the network settings, or 12509 by default, and
' logs each payload as ASCII text with the sender's endpoint. It also sends a one-byte "1"
' datagram to a configured broadcast address on that same port, using a socket the caller
' supplies.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text


Public NotInheritable Class StreamUDP
    ''' <summary>
    ''' CInt converts the setting while the type initializes, so a non-numeric value throws before
    ''' any member can run.
    ''' </summary>
    Private Shared ReadOnly UDP_PORT As Int32 = CInt(GetNetworkSetting("UdpPort", "12509"))
    Private Shared ReadOnly listenPort As Integer = UDP_PORT
    Public Sub New()
    End Sub

    Public Shared Sub StartListener()
        Dim bExit As Boolean = False
        Dim listener As UdpClient = New UdpClient(listenPort)
        Dim groupEP As IPEndPoint = New IPEndPoint(IPAddress.Any, listenPort)
        Try
            While Not bExit
                ConsoleWriteLine("Waiting for broadcast")
                ' Receive blocks until a datagram arrives and then overwrites groupEP with the
                ' sender's address and port.
                Dim bytes As Byte() = listener.Receive(groupEP)
                ConsoleWriteLine("Received broadcast from {0} :", groupEP.ToString())
                ConsoleWriteLine(Encoding.ASCII.GetString(bytes, 0, bytes.Length))
            End While
        Catch ex As Exception
            ConsoleWriteLine(ex.ToString())
        Finally
            ' Finally closes the socket however the loop ends, including after an exception has
            ' been logged.
            listener.Close()
        End Try
    End Sub
    Public Shared Sub Broadcast(ByVal listener As UdpClient)
        Dim groupEP As IPEndPoint
        ' With no setting, the default is IPAddress.Broadcast, which is 255.255.255.255.
        Dim broadcast As IPAddress = IPAddress.Parse(GetNetworkSetting("UdpBroadcast", IPAddress.Broadcast.ToString))
        Dim bytes As Byte() = Encoding.ASCII.GetBytes("1")
        groupEP = New IPEndPoint(broadcast, listenPort)
        ' Sends exactly one byte, the ASCII character "1", to the broadcast endpoint.
        listener.Send(bytes, 1, groupEP)
        ConsoleWriteLine("Message sent to the broadcast address")

    End Sub
    Function Main() As Integer
        StartListener()
        Return 0
    End Function

End Class
