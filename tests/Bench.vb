<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives Form1 as a user does: a pseudo-terminal at a port name that Mono lists, with the
' instrument stand-in from stubs/ or a scripted peer on the other end; modal windows are
' recorded ("caption|text") and answered OK.
Friend NotInheritable Class Bench
    Implements IDisposable

    Private Shared LastPort As Integer = 40
    Public ReadOnly Link As String
    Public ReadOnly Form As Form1
    Public ReadOnly Shown As New List(Of String)
    Public ReadOnly Received As New List(Of String)
    Private Peer As Process
    Private ReadOnly PeerStart As ProcessStartInfo
    Private ReadOnly Closer As New Windows.Forms.Timer With {.Interval = 50}

    ' With a reply function the peer is scripted: it gets each command and answers what the
    ' function returns (Nothing: no answer). Without one it is the stand-in for model and firmware.
    Sub New(Optional model As String = "HD9817T2", Optional firmware As String = "1-20",
            Optional reply As Func(Of String, String) = Nothing, Optional culture As String = "en-US")
        LastPort += 1
        Link = "/dev/ttyUSB" & LastPort
        Dim standIn As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "bin", "Instrument.exe")
        Dim address As String = If(reply Is Nothing, "EXEC:""mono " & standIn & " " & model & " " & firmware & """", "STDIO")
        PeerStart = New ProcessStartInfo("socat", "pty,rawer,link=" & Link & " " & address) With {
            .UseShellExecute = False, .RedirectStandardInput = reply IsNot Nothing, .RedirectStandardOutput = reply IsNot Nothing}
        Plug()
        If reply IsNot Nothing Then
            Dim server As New Thread(Sub() Serve(reply)) With {.IsBackground = True}
            server.Start()
        End If

        Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Form = New Form1()
        AddHandler Closer.Tick, AddressOf AnswerModal
        Closer.Start()
        Form.Show()
    End Sub

    Private Sub Serve(ByVal reply As Func(Of String, String))
        Dim command As New Text.StringBuilder()
        Do
            Dim b As Integer = Peer.StandardOutput.BaseStream.ReadByte()
            If b < 0 Then Return
            If b <> 13 Then
                command.Append(ChrW(b))
                Continue Do
            End If
            SyncLock Received
                Received.Add(command.ToString())
            End SyncLock
            Dim answer As String = reply(command.ToString())
            command.Clear()
            If answer IsNot Nothing Then
                Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(answer & vbCr)
                Peer.StandardInput.BaseStream.Write(bytes, 0, bytes.Length)
                Peer.StandardInput.BaseStream.Flush()
            End If
        Loop
    End Sub

    Private Sub AnswerModal(ByVal sender As Object, ByVal e As EventArgs)
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            If open IsNot Form AndAlso open.Visible AndAlso open.Modal Then
                Dim message As Object = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(open)
                Shown.Add(open.Text & "|" & If(message, String.Join("|", open.Controls.Cast(Of Control).Select(Function(c) c.Text))))
                open.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    ' Pumps the form's messages until the condition holds, for at most ten seconds.
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddSeconds(10)
        Do Until condition()
            If Date.Now > limit Then Throw New TimeoutException()
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ' Picks the port in the list and connects; the heading that Dialog1 shows is recorded.
    Public Sub Connect()
        Dim before As Integer = Shown.Count
        Form.ListBox1.SelectedItem = Link
        Form.BtnOpenPort.PerformClick()
        WaitFor(Function() Shown.Count > before OrElse Form.BtnOpenPort.Enabled)
    End Sub

    ' Presses the measure button and waits for the first reading.
    Public Sub Measure()
        Form.BtnMeasure.PerformClick()
        WaitFor(Function() Form.Label_RH.Text <> "")
    End Sub

    ' Connects, opens the calibration panel and confirms the 75 % calibration, then waits for its
    ' outcome; returns what a scripted peer got after the identification.
    Public Function Calibrate75() As String
        Connect()
        Form.Button5.PerformClick()
        Form.Button1.PerformClick()
        WaitFor(Function() Shown.Count = 3)
        Return String.Join(" ", Received.SkipWhile(Function(command) command <> "GE").Skip(1))
    End Function

    ' Starts the peer on the link, as when the instrument is plugged in.
    Public Sub Plug()
        Peer = Process.Start(PeerStart)
        WaitFor(Function() File.Exists(Link))
    End Sub

    ' Ends the peer, as when the instrument is unplugged.
    Public Sub Kill()
        If Not Peer.HasExited Then Peer.Kill()
        Peer.WaitForExit()
        File.Delete(Link)
    End Sub

    ' Sends the peer a signal: STOP holds its lines back, as an instrument that falls silent; CONT
    ' lets them through again.
    Public Sub Signal(ByVal name As String)
        Process.Start("kill", "-" & name & " " & Peer.Id).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then
            Form.Timer1.Stop()
            WaitFor(Function() Not Form.BackgroundWorker1.IsBusy)
            Form.Dispose()
        End If
        Closer.Dispose()
        Kill()
    End Sub
End Class
