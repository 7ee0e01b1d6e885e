''' <summary>
''' Emulates a telescope mount's text command protocol over TCP so that client software can connect
''' and query it. Start launches a background worker that listens on the chosen address and port,
''' accepts one client, reads each command and writes back a fixed or field-held reply. The worker
''' never touches the list box directly: it sends progress codes that the UI thread logs, and on a
''' dropped connection the UI thread stops and restarts the listener. The address and port are
''' parsed before Start and saved on close, and a timer steps a dome azimuth value in 10-degree
''' increments.
''' </summary>
Public Class Form1
   Public DataReceived As String
   Public Active As Boolean = False
   Public ActiveTCP As Boolean = False
   Dim ReceiveEx As String
   Dim TcpEx As String
   Private IPaddrTCP As System.Net.IPAddress
   Private IPportTCP As Integer
   Dim client As System.Net.Sockets.TcpClient
   Dim tcpLisener As System.Net.Sockets.TcpListener
   Dim stream As System.Net.Sockets.NetworkStream
   Dim server As System.Net.Sockets.TcpListener
   ''' <summary>
   ''' Dome azimuth in degrees, kept to multiples of 10 between 0 and 350 by TimerMove_Tick.
   ''' DomeAZgoto is the target azimuth, and DomeAZmove selects the mode: 1 turns the dome up, 2
   ''' turns it down, and any other value steps it toward the target.
   ''' </summary>
   Dim DomeAZ As Integer = 0
   Dim DomeAZgoto As Integer = 0
   Dim DomeAZmove As Integer = 0
   Dim Count As Integer = 0
   ''' <summary>
   ''' These are returned as they stand for the :GR# and :GD# queries, so each keeps its trailing #
   ''' terminator.
   ''' </summary>
   Dim RA As String = "14:06:11.0#"
   Dim DEC As String = "+11*00:00#"
   Dim DomeCommand As String = ""

   Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Dim ThisHost As String
      Dim HostIPs() As System.Net.IPAddress
      ListBox1.Items.Clear()
      TextBoxIP.Text = My.Settings.IPaddress
      TextBoxPort.Text = My.Settings.IPport
      ' Applies the saved address and port right away, so Start works without first pressing the
      ' button.
      ButtonLocal_Click(ButtonLocal, System.EventArgs.Empty)
      ThisHost = System.Net.Dns.GetHostName()
      HostIPs = System.Net.Dns.GetHostAddresses(ThisHost)
      ComboBoxLocalIP.Items.Clear()
      Dim i As Integer
      For i = 0 To UBound(HostIPs)
         If HostIPs(i).AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then           'only add IPv4 addresses to the drop down box
            ComboBoxLocalIP.Items.Add(HostIPs(i).ToString)
         End If
      Next
      ' Chooses the first IPv4 address, if one was found.
      If ComboBoxLocalIP.Items.Count > 0 Then ComboBoxLocalIP.SelectedIndex = 0
   End Sub

   Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      ' Saves the raw text, not the parsed values, so text that does not parse is saved and fails
      ' again at the next load.
      My.Settings.IPaddress = TextBoxIP.Text
      My.Settings.IPport = TextBoxPort.Text
   End Sub


   Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
      ' A new worker is made for each start, because Stop cancels the old one and the automatic
      ' restart after a dropped connection calls this handler again.
      TCPWorker = New System.ComponentModel.BackgroundWorker
      TCPWorker.WorkerReportsProgress = True
      TCPWorker.WorkerSupportsCancellation = True
      TCPWorker.RunWorkerAsync()
      Active = True
      ActiveTCP = True
      ButtonStart.Enabled = False
      ButtonStop.Enabled = True
      TimerMove.Enabled = True
      ListBox1.Items.Add("Listener started")
   End Sub

   Private Sub ButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStop.Click
      Active = False
      ButtonStart.Enabled = True
      ButtonStop.Enabled = False
      ActiveTCP = False
      TimerMove.Enabled = False
      ' Cancellation alone cannot interrupt the blocking accept or read calls in DoWork, so the
      ' socket objects must also be closed below.
      TCPWorker.CancelAsync()
      ' Stopping the listener makes a pending accept throw, and closing the client a pending read.
      ' The worker sees the cancellation, reports neither, and ends.
      If Not server Is Nothing Then server.Stop()
      If Not client Is Nothing Then client.Close()
   End Sub

   Private Sub Update_List()
      ListBox1.Items.Add(DataReceived)
   End Sub

   Private Sub ButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClear.Click
      ListBox1.Items.Clear()
      Count = 0
   End Sub

   Private WithEvents TCPWorker As System.ComponentModel.BackgroundWorker

   Private Sub TCPWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TCPWorker.DoWork
      ' Each read takes at most 51 bytes, which is the upper bound of 50 plus one, and longer
      ' input is joined across the following reads.
      Dim bytes(50) As Byte
      Dim Sendbytes(50) As Byte
      Dim i As Integer
      Dim data As String
      Dim DomeCmd As String
      Dim EndOfLine As String
      Dim Use_V As String
      Try
         ' The port decides the dialect. Port 23 answers :V# with VCP4 followed by a line feed,
         ' and every other port answers V2 and adds no terminator to any reply.
         If IPportTCP = 23 Then   'Set up for V terminated with \n 
            EndOfLine = vbLf
            Use_V = "VCP4"
         Else            'Set up for :V# no terminator
            EndOfLine = ""
            Use_V = "V2"
         End If
         server = New System.Net.Sockets.TcpListener(IPaddrTCP, IPportTCP)
         server.Start()
         ' Blocks until one client connects, and only that one client is served until the
         ' connection ends and the listener restarts.
         client = server.AcceptTcpClient()
         stream = client.GetStream()

         While ActiveTCP
            TcpEx = ""
            Try
               DomeCommand = ""
               ' Keeps reading while more bytes are already waiting, so one burst is collected as
               ' one command. After the loop, i holds only the count from the last read.
               Do
                  i = stream.Read(bytes, 0, bytes.Length)  'read from stream
                  DomeCommand = DomeCommand & System.Text.Encoding.ASCII.GetString(bytes, 0, i)
               Loop While stream.DataAvailable
               ' A read that returns 0 bytes means the peer closed the socket, and code 0 makes
               ' the UI restart the listener.
               If i = 0 Then
                  TCPWorker.ReportProgress(0, "Socket Closed")
                  Exit While
               Else
                  TCPWorker.ReportProgress(1, DomeCommand)
                  DomeCmd = DomeCommand
                  Sendbytes = Nothing
                  ' When the power box is checked, Y1 is sent ahead of any reply to every command.
                  If CheckBoxPwr.Checked = True Then
                     data = "Y1"
                     Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                     stream.Write(Sendbytes, 0, data.Length)
                     TCPWorker.ReportProgress(1, " " & System.Text.Encoding.ASCII.GetString(Sendbytes, 0, Sendbytes.Length))
                  End If
                  ' The whole collected text must equal a command exactly, so two commands
                  ' arriving in one burst fall through to Case Else and get no reply.
                  Select Case DomeCmd
                     Case ":V#"
                        data = Use_V & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":Gt#"         'latitude
                        data = "+38*20:55#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":Gg#"         'longitude
                        data = "+076*55:32#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GS#"          'sidereal time
                        data = "14:07:53.0#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GL#"          'local time
                        data = "11:13:44.8#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GM#"          'Sites name
                        data = "00:00:00.0#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GR#"         'RA
                        data = RA & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GD#"         'Dec
                        data = DEC & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GZ#"         'Azimuth
                        data = "+181*07:59#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GA#"         'Altitude
                        data = "+62*38:47#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":pS#"
                        data = "East#" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":GOS#"         'side of pier
                        If IPportTCP = 23 Then   'Set up for X CP4
                           data = "099000261O000039#" & EndOfLine
                        Else            'Set up for X CP3
                           data = "029000220O000#" & EndOfLine
                        End If
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     Case ":MS#"          'Slew commands
                        data = "0" & EndOfLine
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                        stream.Write(Sendbytes, 0, data.Length)
                     ' An empty array keeps the log line below valid, so an unknown command is
                     ' logged with an empty reply.
                     Case Else
                        Sendbytes = System.Text.Encoding.ASCII.GetBytes("")
                  End Select
                  ' Set commands carry a value after the prefix, for example :Sr14:06:11#, so only
                  ' the first three characters are matched and the reply is 1. The values are not
                  ' stored, and RA and DEC keep their defaults.
                  If Mid(DomeCmd, 1, 3) = ":Sr" Then
                     data = "1" & EndOfLine
                     Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                     stream.Write(Sendbytes, 0, data.Length)
                  ElseIf Mid(DomeCmd, 1, 3) = ":Sd" Then
                     data = "1" & EndOfLine
                     Sendbytes = System.Text.Encoding.ASCII.GetBytes(data)
                     stream.Write(Sendbytes, 0, data.Length)
                  End If
                  ' Logs the last reply written, so after a set command this shows the 1 rather
                  ' than anything written earlier.
                  TCPWorker.ReportProgress(1, " " & System.Text.Encoding.ASCII.GetString(Sendbytes, 0, Sendbytes.Length))
               End If
            Catch ex As Exception
               TcpEx = ex.Message
               If Not TCPWorker.CancellationPending Then TCPWorker.ReportProgress(0, TcpEx)
               Exit While
            End Try
         End While
         ' Runs after the loop ends because of a closed socket, an exception, or ActiveTCP being
         ' cleared.
         client.Close()
      Catch ex As Exception
         ' Reports a listener that could not start, as on a port in use.
         If Not TCPWorker.CancellationPending Then TCPWorker.ReportProgress(2, ex.Message)
      End Try
   End Sub

   Private Sub TimerMove_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMove.Tick
      ' Each tick moves the value by 10 degrees and wraps at the ends. For example, in mode 2 a
      ' value of 0 becomes -10, which becomes 350, and in mode 1 a value of 350 becomes 360, which
      ' becomes 0.
      Select Case DomeAZmove
         Case 2
            DomeAZ = DomeAZ - 10
            If DomeAZ < 0 Then DomeAZ = 350
            DomeAZgoto = DomeAZ
         Case 1
            DomeAZ = DomeAZ + 10
            If DomeAZ > 350 Then DomeAZ = 0
            DomeAZgoto = DomeAZ
         Case Else
            ' Moves toward the target by the shortest change in value and not around the circle,
            ' so going from 350 to 0 takes 35 steps down.
            If DomeAZ <> DomeAZgoto Then
               If DomeAZ > DomeAZgoto Then
                  DomeAZ = DomeAZ - 10
               Else
                  DomeAZ = DomeAZ + 10
               End If
            End If
      End Select
   End Sub

#Region "Progress changed events, event updates GUI"
   Private Sub TCPWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles TCPWorker.ProgressChanged
      Dim EventMsg As String = e.UserState
      ' Runs on the UI thread. Code 0 means the connection ended or failed. Code 1 carries traffic
      ' to log. Code 2 means the listener could not start.
      Select Case e.ProgressPercentage
         Case 0   'update from TCP
            ActiveTCP = False
            ' Code 0 is sent only after a client was accepted, so client is set here. Stopping and
            ' then starting again makes a new listener for the next client.
            client.Close()
            TCPWorker.CancelAsync()
            ListBox1.Items.Add(EventMsg)
            ButtonStop.PerformClick()
            ButtonStart.PerformClick()
         Case 1     'message from domecommand event
            Count = Count + 1
            ListBox1.Items.Add(Count & "  " & EventMsg)
            ListBox1.SelectedIndex = ListBox1.Items.Count - 1
         Case 2   'listener failed
            ListBox1.Items.Add(EventMsg)
            ButtonStop.PerformClick()
      End Select
   End Sub
#End Region

   Private Sub ButtonLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLocal.Click
      Try
         ' If the address does not parse, the port parse below is skipped and the old port stays
         ' in use. The same message appears when the port text is not a number.
         IPaddrTCP = System.Net.IPAddress.Parse(TextBoxIP.Text)
         ListBox1.Items.Add("TCP address set to " & TextBoxIP.Text)
         ' The worker reads these fields only when it starts, so a change takes effect at the next
         ' Start.
         IPportTCP = CInt(TextBoxPort.Text)
         ListBox1.Items.Add("TCP port set to " & TextBoxPort.Text)
      Catch ex As Exception
         ListBox1.Items.Add("Cannot convert entered text to IP address")
      End Try
   End Sub

   Private Sub ButtonSetLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetLocal.Click
      ' Sets the loopback address, then applies it through the same parsing path.
      TextBoxIP.Text = "127.0.0.1"
      ButtonLocal.PerformClick()
   End Sub

   Private Sub ButtonNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNetwork.Click
      ' Uses the IPv4 address picked from the list filled at load, and if none is selected, the
      ' parse in ButtonLocal_Click fails and its message is logged.
      TextBoxIP.Text = ComboBoxLocalIP.SelectedItem
      ButtonLocal.PerformClick()
   End Sub

End Class
