''' <summary>
''' One test for each job of the program, each through a Form1 shown as the program shows it. The
''' listener's log arrives as progress events on this thread, so the helpers pump the message loop.
''' </summary>
Public Class Form1Tests
   Implements IDisposable

   ''' <summary>
   ''' xunit builds a new instance for each test, so every test gets its own form and its own log.
   ''' </summary>
   Private ReadOnly Form As New FenviNo.Form1()
   ''' <summary>
   ''' Set by Connect and closed in Dispose; it stays Nothing in tests that never connect.
   ''' </summary>
   Private Client As TcpClient

   Public Sub New()
      ' Showing the form fills the boxes from the saved settings and logs the two "set to" lines,
      ' which the first start test expects to be the whole log.
      Form.Show()
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      ' A closed client makes the listener restart; let that finish before stopping it.
      If Client IsNot Nothing AndAlso Client.Connected Then
         Client.Close()
         WaitFor(Function() LogLineFromEnd(1) = "Listener started")
      End If
      ' Stop is lit only while a listener runs, so clicking it here is skipped after tests that
      ' never started one or that stopped it themselves.
      If Form.ButtonStop.Enabled Then Form.ButtonStop.PerformClick()
      Form.Dispose()
   End Sub

   ''' <summary>
   ''' Polls the condition every 10 ms, pumping messages so progress events reach the log, and
   ''' returns False at the deadline instead of throwing; callers decide whether that is a failure
   ''' or the expected outcome.
   ''' </summary>
   Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 5) As Boolean
      Dim deadline As Date = Now.AddSeconds(seconds)
      Do Until condition()
         If Now > deadline Then Return False
         Application.DoEvents()
         Threading.Thread.Sleep(10)
      Loop
      Return True
   End Function

   ''' <summary>
   ''' Takes a fresh snapshot of the list box on each call, so waits see lines added since the last
   ''' call.
   ''' </summary>
   Private Function Log() As String()
      Return Form.ListBox1.Items.Cast(Of Object).Select(Function(item) item.ToString).ToArray
   End Function

   ''' <summary>The log line that stands count lines from the end, 1 being the last.</summary>
   Private Function LogLineFromEnd(ByVal count As Integer) As String
      Dim lines As String() = Log()
      ' Gives Nothing when the log is too short, e.g. count 2 on a one-line log, so waiting
      ' comparisons simply stay False.
      Return If(count <= lines.Length, lines(lines.Length - count), Nothing)
   End Function

   ''' <summary>
   ''' The address and port are applied through the Local button before Start, so the listener uses
   ''' these values and not the saved ones.
   ''' </summary>
   Private Sub Listen(ByVal port As Integer)
      Form.TextBoxIP.Text = "127.0.0.1"
      Form.TextBoxPort.Text = port.ToString
      Form.ButtonLocal.PerformClick()
      ' As under Application.Run, the worker's events come back to this thread, not to xunit.
      Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
      Form.ButtonStart.PerformClick()
   End Sub

   ''' <summary>The worker opens the port a moment after Start is clicked.</summary>
   Private Shared Function Listening(ByVal port As Integer) As Boolean
      ' Asks the system for its active TCP listeners, on any address, so it reflects the port
      ' really being open rather than what the form logged.
      Return Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(Function(endPoint) endPoint.Port = port)
   End Function

   Private Sub Connect(ByVal port As Integer)
      ' Connecting before the worker opens the port would be refused, so this waits first.
      Assert.True(WaitFor(Function() Listening(port)), "nothing listens on " & port)
      Client = New TcpClient("127.0.0.1", port)
   End Sub

   ''' <summary>
   ''' Sends one command, waits until the log holds its lines (the command, any "Y1" and the
   ''' reply) and returns what the listener sent back.
   ''' </summary>
   Private Function Ask(ByVal command As String, Optional ByVal lines As Integer = 2) As String
      Dim stream As NetworkStream = Client.GetStream()
      ' Counted before writing, so only lines caused by this command are awaited: two for the
      ' command and the reply, three when "Y1" is also logged.
      Dim expected As Integer = Log().Length + lines
      Dim sent As Byte() = System.Text.Encoding.ASCII.GetBytes(command)
      stream.Write(sent, 0, sent.Length)
      Assert.True(WaitFor(Function() Log().Length >= expected), "no log for " & command)
      Dim reply As String = ""
      Dim buffer(99) As Byte
      ' DataAvailable does not block, so reading only starts once the log shows the reply; a
      ' command that gets no answer, such as ":Q#", yields "".
      Do While stream.DataAvailable
         reply &= System.Text.Encoding.ASCII.GetString(buffer, 0, stream.Read(buffer, 0, buffer.Length))
      Loop
      Return reply
   End Function

   <Fact>
   Public Sub Start_ShowsAndAppliesTheSavedAddressAndPort()
      Assert.Equal("GARVITOR Network Emulator v2.1", Form.Text)
      Assert.Equal(FenviNo.My.MySettings.Default.IPaddress, Form.TextBoxIP.Text)
      Assert.Equal(FenviNo.My.MySettings.Default.IPport, Form.TextBoxPort.Text)
      Assert.Equal({"TCP address set to " & Form.TextBoxIP.Text, "TCP port set to " & Form.TextBoxPort.Text}, Log())
      ' The address list selects its first entry on start.
      Assert.Equal(0, Form.ComboBoxLocalIP.SelectedIndex)
   End Sub

   <Fact>
   Public Sub SetTcp_LogsTheTypedAddressAndPortAndRefusesABadAddress()
      Form.TextBoxIP.Text = "127.0.0.1"
      Form.TextBoxPort.Text = "7781"
      Form.ButtonLocal.PerformClick()
      Assert.Equal("TCP address set to 127.0.0.1", LogLineFromEnd(2))
      Assert.Equal("TCP port set to 7781", LogLineFromEnd(1))
      Form.TextBoxIP.Text = "not an address"
      Form.ButtonLocal.PerformClick()
      Assert.Equal("Cannot convert entered text to IP address", LogLineFromEnd(1))
   End Sub

   <Fact>
   Public Sub Local_PutsTheLoopbackAddressInTheBoxAndAppliesIt()
      ' The box is emptied first, so the assertion shows the button filled it.
      Form.TextBoxIP.Text = ""
      Form.ButtonSetLocal.PerformClick()
      Assert.Equal("127.0.0.1", Form.TextBoxIP.Text)
      Assert.Equal("TCP address set to 127.0.0.1", LogLineFromEnd(2))
   End Sub

   <Fact>
   Public Sub Network_PutsTheChosenAddressInTheBoxAndAppliesIt()
      Form.TextBoxIP.Text = ""
      Form.ButtonNetwork.PerformClick()
      Assert.Equal(Form.ComboBoxLocalIP.SelectedItem, Form.TextBoxIP.Text)
      Assert.Equal("TCP address set to " & Form.TextBoxIP.Text, LogLineFromEnd(2))
   End Sub

   <Fact>
   Public Sub Start_ListensOnTheAppliedPort()
      Listen(7782)
      Assert.Equal("Listener started", LogLineFromEnd(1))
      Assert.False(Form.ButtonStart.Enabled)
      Assert.True(Form.ButtonStop.Enabled)
      Connect(7782)
      Assert.Equal("V2", Ask(":V#"))
   End Sub

   <Fact>
   Public Sub Start_LogsWhyItCannotListenAndLightsStartAgain()
      Dim other As New TcpListener(Net.IPAddress.Loopback, 7790)
      other.Start()
      Try
         ' Port 99999 makes no listener at all; 7790 makes one that finds the port in use.
         For Each port As Integer In {99999, 7790}
            Listen(port)
            Assert.True(WaitFor(Function() Form.ButtonStart.Enabled), "Start stays grey on " & port)
            Assert.False(Form.ButtonStop.Enabled)
            Assert.Equal("Listener started", LogLineFromEnd(2))
         Next
      Finally
         other.Stop()
      End Try
   End Sub

   <Fact>
   Public Sub Cp3_AnswersEachCommandAndLogsItNumbered_AndNothingElse()
      Listen(7783)
      Connect(7783)
      ' Each row pairs a command with its exact reply; the last two rows get no reply at all.
      Dim answers(,) As String = {{":V#", "V2"}, {":Gt#", "+38*20:55#"}, {":Gg#", "+076*55:32#"},
         {":GS#", "14:07:53.0#"}, {":GL#", "11:13:44.8#"}, {":GM#", "00:00:00.0#"},
         {":GR#", "14:06:11.0#"}, {":GD#", "+11*00:00#"}, {":GZ#", "+181*07:59#"},
         {":GA#", "+62*38:47#"}, {":pS#", "East#"}, {":GOS#", "029000220O000#"}, {":MS#", "0"},
         {":Sr14:06:11#", "1"}, {":Sd+11*00:00#", "1"}, {":Q#", ""}, {":V#:GR#", ""}}
      For i As Integer = 0 To answers.GetUpperBound(0)
         Assert.Equal(answers(i, 1), Ask(answers(i, 0)))
      Next
      ' Each of the 17 commands logs two lines, 34 in all, numbered from 1 regardless of the
      ' earlier status lines; a command follows its number after two spaces and a reply after
      ' three.
      Assert.Equal("1  :V#", LogLineFromEnd(34))
      Assert.Equal("2   V2", LogLineFromEnd(33))
      ' The last reply is empty, so its line ends in the three spaces.
      Assert.Equal("34   ", LogLineFromEnd(1))
   End Sub

   <Fact>
   Public Sub Cp4_OnPort23EndsEachReplyWithALineFeed()
      ' On port 23 the version and ":GOS#" replies differ from those on other ports, and every
      ' reply ends in a line feed.
      Listen(23)
      Connect(23)
      Assert.Equal("VCP4" & vbLf, Ask(":V#"))
      Assert.Equal("099000261O000039#" & vbLf, Ask(":GOS#"))
      Assert.Equal("+38*20:55#" & vbLf, Ask(":Gt#"))
      Assert.Equal("1" & vbLf, Ask(":Sr14:06:11#"))
   End Sub

   <Fact>
   Public Sub PowerUp_SendsY1AheadOfEveryReply()
      ' Checked before Start, so the listener sees it from the first command.
      Form.CheckBoxPwr.Checked = True
      Listen(7785)
      Connect(7785)
      ' "Y1" and the reply arrive back to back and are read as one string, hence "Y1V2" and three
      ' log lines.
      Assert.Equal("Y1V2", Ask(":V#", 3))
      Assert.Equal("Y1", Ask(":Q#", 3))
   End Sub

   <Fact>
   Public Sub Disconnect_LogsSocketClosedAndServesTheNextClient()
      Listen(7786)
      Connect(7786)
      Assert.Equal("V2", Ask(":V#"))
      Client.Close()
      ' Closing the client logs "Socket Closed" and then restarts the listener for the next
      ' connection.
      Assert.True(WaitFor(Function() LogLineFromEnd(1) = "Listener started"))
      Assert.Equal("Socket Closed", LogLineFromEnd(2))
      Connect(7786)
      Assert.Equal("V2", Ask(":V#"))
   End Sub

   <Fact>
   Public Sub Stop_ClosesTheListenerAndTheClient()
      Listen(7787)
      Connect(7787)
      Assert.Equal("V2", Ask(":V#"))
      Form.ButtonStop.PerformClick()
      Assert.True(Form.ButtonStart.Enabled)
      Assert.False(Form.ButtonStop.Enabled)
      ' Without a timeout the Read below could block forever; it returns 0 once the listener has
      ' closed its end.
      Client.ReceiveTimeout = 5000
      Assert.Equal(0, Client.GetStream().Read(New Byte(9) {}, 0, 10))
      Client.Close()
      ' Here a False result is the pass: after Stop, closing the client must not restart the
      ' listener within one second.
      Assert.False(WaitFor(Function() Form.ButtonStop.Enabled, 1), "the listener started again")
      ' With nothing listening the connection is refused, which TcpClient reports as a
      ' SocketException.
      Assert.Throws(Of SocketException)(Function() New TcpClient("127.0.0.1", 7787))
   End Sub

   <Fact>
   Public Sub Clear_EmptiesTheLogAndRestartsTheNumbering()
      Listen(7788)
      Connect(7788)
      ' The reply is ignored; Ask is used here only to wait until the two log lines exist.
      Ask(":V#")
      Form.ButtonClear.PerformClick()
      Assert.Empty(Log())
      Ask(":V#")
      ' After Clear the numbering starts again at 1.
      Assert.Equal({"1  :V#", "2   V2"}, Log())
   End Sub

   <Fact>
   Public Sub Close_SavesTheBoxesAndThePositionForTheNextStart()
      Form.TextBoxIP.Text = "127.0.0.1"
      Form.TextBoxPort.Text = "7789"
      Form.Location = New Drawing.Point(40, 30)
      ' Closing the form writes the boxes and its position into the settings that the next form
      ' reads.
      Form.Close()
      Assert.Equal("7789", FenviNo.My.MySettings.Default.IPport)
      Assert.Equal(New Drawing.Point(40, 30), FenviNo.My.MySettings.Default.MainPos)
      Using nextStart As New FenviNo.Form1()
         nextStart.Show()
         Assert.Equal("7789", nextStart.TextBoxPort.Text)
         Assert.Equal(New Drawing.Point(40, 30), nextStart.Location)
         ' The list box holds strings, so Cast(Of String) succeeds.
         Assert.Contains("TCP port set to 7789", nextStart.ListBox1.Items.Cast(Of String))
      End Using
   End Sub

End Class
