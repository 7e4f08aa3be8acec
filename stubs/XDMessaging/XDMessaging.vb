' Stand-in for the XDMessaging library (TheCodeKing.Net.Messaging), which no registry here serves.
' Only the members that program 2 calls. A channel is a UDP port on the loopback address derived
' from the channel's name; the listener reads what has arrived on the thread that created it, as
' a window-message transport does.

Public Enum XDTransportMode
    WindowsMessaging
End Enum

Public Class DataGram
    Public ReadOnly Message As String

    Public Sub New(ByVal message As String)
        Me.Message = message
    End Sub

    Friend Shared Function Port(ByVal channel As String) As Integer
        Dim hash As Integer = 0
        For Each c As Char In channel
            hash = (hash * 31 + AscW(c)) Mod 16000
        Next
        Return 49152 + hash
    End Function
End Class

Public Class XDMessageEventArgs
    Inherits EventArgs
    Public ReadOnly DataGram As DataGram

    Public Sub New(ByVal dataGram As DataGram)
        Me.DataGram = dataGram
    End Sub
End Class

Public Interface IXDBroadcast
    Sub SendToChannel(ByVal channel As String, ByVal message As String)
End Interface

Public Class XDBroadcast
    Implements IXDBroadcast

    Public Shared Function CreateBroadcast(ByVal mode As XDTransportMode, ByVal propagateNetwork As Boolean) As IXDBroadcast
        Return New XDBroadcast()
    End Function

    ''' <summary>
    ''' The datagram holds the message in UTF-8; the port tells the channel.
    ''' </summary>
    Public Sub SendToChannel(ByVal channel As String, ByVal message As String) Implements IXDBroadcast.SendToChannel
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(message)
        Using client As New UdpClient()
            client.Send(bytes, bytes.Length, New IPEndPoint(IPAddress.Loopback, DataGram.Port(channel)))
        End Using
    End Sub
End Class

Public Class XDListener
    Public Delegate Sub XDMessageHandler(ByVal sender As Object, ByVal e As XDMessageEventArgs)
    Public Event MessageReceived As XDMessageHandler

    Private client As UdpClient
    Private WithEvents odbior As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub RegisterChannel(ByVal channelName As String)
        client = New UdpClient(New IPEndPoint(IPAddress.Loopback, DataGram.Port(channelName)))
        odbior.Start()
    End Sub

    Private Sub odbior_Tick(sender As Object, e As EventArgs) Handles odbior.Tick
        While client.Available > 0
            Dim nadawca As IPEndPoint = Nothing
            RaiseEvent MessageReceived(Me, New XDMessageEventArgs(New DataGram(Encoding.UTF8.GetString(client.Receive(nadawca)))))
        End While
    End Sub
End Class
