' One test for each job of the program, through Form1 with the instrument stand-in on the port.
Public Class JobsTests

    <Fact>
    Public Sub Start_LoadsLabelsFromTheDictionaryListsPortsAndTicksTheClock()
        ' Bench sets the thread culture before it creates Form1, so the form loads the Italian
        ' labels here.
        Using bench As New Bench(culture:="it-IT")
            Assert.Equal("VelneVan", bench.Form.Text)
            Assert.Equal("AVVIA", bench.Form.BtnMeasure.Text)
            Assert.Equal("Esci", bench.Form.ExitToolStripMenuItem.Text)
            Assert.Contains(bench.Link, bench.Form.ListBox1.Items.Cast(Of String))
            ' Bench's link need not be the first port listed, so these two lines check that the
            ' first entry is selected at start and that its name goes into the serial port.
            Assert.Equal(0, bench.Form.ListBox1.SelectedIndex)
            Assert.Equal(bench.Form.ListBox1.Items(0), bench.Form.SerialPort1.PortName)
            Dim clock As String = bench.Form.ToolStripStatusLabel1.Text
            ' The status clock has to change within the ten seconds that WaitFor allows, or the
            ' test throws a TimeoutException.
            Bench.WaitFor(Function() bench.Form.ToolStripStatusLabel1.Text <> clock)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosePort_SetsTheSerialPort()
        Using bench As New Bench()
            ' Selecting a list entry sets the port name at once, with no click.
            bench.Form.ListBox1.SelectedItem = bench.Link
            Assert.Equal(bench.Link, bench.Form.SerialPort1.PortName)
        End Using
    End Sub

    <Fact>
    Public Sub Connect_IdentifiesTheInstrumentAndShowsItsHeading()
        Using bench As New Bench()
            ' Connect returns once a modal window is recorded or the open button is enabled again.
            bench.Connect()
            Assert.Equal("VelneVan - HD9817T2 - 17050042", bench.Form.Text)
            Assert.Equal(Color.ForestGreen, bench.Form.ToolStripStatusLabel2.BackColor)
            Assert.Equal("Instrument connected", bench.Form.ToolStripStatusLabel2.Text)
            Assert.True(bench.Form.Button5.Enabled AndAlso bench.Form.BtnClosePort.Enabled AndAlso bench.Form.InfoToolStripMenuItem.Enabled)
            Assert.Matches("^Info\|HD9817T2\r\nSN=17050042\r\nFirm.Ver=1-20\r\nFirm.Date=.+\r\nFactory cal: .+\r\nUser cal: .+\r\n", bench.Shown.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ConnectFailing_ReportsAPortThatCannotOpenAndClosesOneThatGivesNoProperReply()
        ' The scripted peer answers "?" to every command, so no identification reply is ever
        ' proper.
        Using bench As New Bench(reply:=Function(command) "?")
            ' With link /dev/ttyUSB41 this plain file is /dev/ttyUSB419; Refresh_Com_List lists
            ' it, and the test expects opening it to fail.
            Dim broken As String = bench.Link & "9"
            File.WriteAllText(broken, "")
            Try
                bench.Form.Refresh_Com_List()
                bench.Form.ListBox1.SelectedItem = broken
                bench.Form.BtnOpenPort.PerformClick()
                ' Single shows that the failed open brings up only this message and no heading.
                Assert.EndsWith("|COM not available", bench.Shown.Single())
                Assert.True(bench.Form.ListBox1.Enabled)
            Finally
                ' The file is deleted even if an assertion fails, so no later port list shows it.
                File.Delete(broken)
            End Try

            bench.Connect()
            Assert.False(bench.Form.SerialPort1.IsOpen)
            Assert.Equal(Color.Red, bench.Form.ToolStripStatusLabel2.BackColor)
            ' This pins the exact command sequence sent before the program gives up, so changing
            ' the number of retries breaks the test.
            Assert.Equal({"p0", "p0", "G0", "G0", "G0"}, bench.Received)
        End Using
    End Sub

    <Fact>
    Public Sub Disconnect_ClosesThePortAndGoesBackToUnconnected()
        Using bench As New Bench()
            bench.Connect()
            bench.Form.BtnClosePort.PerformClick()
            ' Closing the port takes effect at once, so these checks need no wait.
            Assert.False(bench.Form.SerialPort1.IsOpen)
            Assert.Equal("VelneVan", bench.Form.Text)
            Assert.Equal("Instrument not connected", bench.Form.ToolStripStatusLabel2.Text)
            Assert.True(bench.Form.BtnOpenPort.Enabled AndAlso bench.Form.ListBox1.Enabled)
            Assert.False(bench.Form.Button5.Enabled OrElse bench.Form.Panel1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MeasurePolled_ShowsTemperatureAndHumidityUntilStopped()
        ' Model index 3 does not send readings by itself, so the form has to poll with S0.
        Using bench As New Bench("HD9817T3", "1-5")
            bench.Connect()
            bench.Measure()
            Assert.Equal("23.5", bench.Form.Label_Tempe.Text)
            Assert.Equal("45.0", bench.Form.Label_RH.Text)
            Assert.Equal("Temperature [°C]", bench.Form.GroupBox4.Text)
            Assert.Equal("STOP", bench.Form.BtnMeasure.Text)
            bench.Form.BtnMeasure.PerformClick()
            ' Joining the two texts checks that stopping clears both labels.
            Assert.Equal("", bench.Form.Label_Tempe.Text & bench.Form.Label_RH.Text)
            Assert.Equal("START", bench.Form.BtnMeasure.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MeasureFreeRunning_ShowsTheLinesThatTheInstrumentSends()
        ' Model index 1 sends a reading every second by itself and answers S0 with ERR, so only
        ' the unasked lines can fill the labels.
        Using bench As New Bench("HD9817T1.1", "1-7")
            bench.Connect()
            bench.Measure()
            Assert.Equal("23.5", bench.Form.Label_Tempe.Text)
            Assert.Equal("45.0", bench.Form.Label_RH.Text)
            ' A silent spell longer than the read timeout blanks the readings; measuring goes on.
            bench.Signal("STOP")
            ' While socat is stopped no line arrives.
            Bench.WaitFor(Function() bench.Form.Label_RH.Text = "")
            bench.Signal("CONT")
            ' Readings come back without another START.
            Bench.WaitFor(Function() bench.Form.Label_RH.Text = "45.0")
            ' Measuring is stopped first, because Dispose waits for BackgroundWorker1 to finish.
            bench.Form.BtnMeasure.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Calibrate75_ConfirmsTheValueAndEnablesThe33Point()
        Using bench As New Bench("HD9817T2", "1-20")
            ' The three windows are the heading, the confirmation and the outcome, in that order.
            bench.Calibrate75()
            Assert.StartsWith("Calibration at 75% RH|", bench.Shown(1))
            Assert.Equal("Calibration|Calibration at 75% RH done.", bench.Shown(2))
            ' The 33 % point becomes available only after the 75 % point is done.
            Assert.True(bench.Form.Button2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Calibrate33_ConfirmsTheValue()
        ' 1-14 is below this model's gate, so HA and HB are taken at once; this model also repeats
        ' the command before its verdict, giving two reply lines.
        Using bench As New Bench("HD9817T1", "1-14")
            bench.Calibrate75()
            bench.Form.Button2.PerformClick()
            ' Two more windows come after the three from Calibrate75: the confirmation and the
            ' outcome.
            Bench.WaitFor(Function() bench.Shown.Count = 5)
            Assert.StartsWith("Calibration at 33% RH|", bench.Shown(3))
            Assert.Equal("Calibration|Calibration at 33% RH done.", bench.Shown(4))
        End Using
    End Sub

    <Fact>
    Public Sub TemperatureUnit_SwitchesTheInstrumentToFahrenheit()
        Using bench As New Bench("HD9817T3", "1-9")
            bench.Connect()
            bench.Form.ImperialToolStripMenuItem.PerformClick()
            Bench.WaitFor(Function() bench.Shown.Count = 2)
            Assert.Equal("Information|Command received.", bench.Shown(1))
            bench.Measure()
            ' 23.5 × 9 / 5 + 32 = 74.3.
            Assert.Equal("74.3", bench.Form.Label_Tempe.Text)
            Assert.Equal("Temperature [°F]", bench.Form.GroupBox4.Text)
            bench.Form.BtnMeasure.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub InstrumentInfo_ShowsTheHeadingAgain()
        Using bench As New Bench()
            bench.Connect()
            bench.Form.InfoToolStripMenuItem.PerformClick()
            ' The Info menu shows the same text as the heading recorded on connecting.
            Assert.Equal(bench.Shown(0), bench.Shown(1))
        End Using
    End Sub

    <Fact>
    Public Sub CalibrationPanel_SwapsWithTheMeasuringPanel()
        Using bench As New Bench()
            bench.Connect()
            ' One button swaps the panels and swaps its own caption back and forth.
            bench.Form.Button5.PerformClick()
            Assert.True(bench.Form.Panel2.Visible AndAlso Not bench.Form.Panel1.Visible)
            Assert.Equal("MEASURE", bench.Form.Button5.Text)
            bench.Form.Button5.PerformClick()
            Assert.True(bench.Form.Panel1.Visible AndAlso Not bench.Form.Panel2.Visible)
            Assert.Equal("CAL RH%", bench.Form.Button5.Text)
        End Using
    End Sub

    <Fact>
    Public Sub About_ShowsTitleVersionCopyrightAndDescription()
        Using bench As New Bench()
            bench.Form.AboutToolStripMenuItem.PerformClick()
            ' The About window is recorded as its caption and then its controls' texts joined by
            ' bars, in control order.
            Assert.Matches("^About VelneVan\|VelneVan\|Version 1\.0\.0.*\|Copyright © VelneVan\|Connects over a serial port", bench.Shown.Single())
        End Using
    End Sub

    <Fact>
    Public Sub UserManual_OpensThePageBesideTheProgramOrWarns()
        Using bench As New Bench()
            ' Because the page exists, the expected error cannot come from a missing file.
            Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Help_HD9817TC", "Home.htm")))
            bench.Form.HelpManualToolStripMenuItem.PerformClick()
            Assert.Equal("Error|The user manual cannot be opened.", bench.Shown.Single())
        End Using
    End Sub

    <Fact>
    Public Sub LostConnection_StopsMeasuringAndClosesThePortThenOneStartMeasuresAgain()
        Using bench As New Bench()
            bench.Connect()
            bench.Measure()
            ' Kill ends socat and deletes the link while a measurement is running.
            bench.Kill()
            Bench.WaitFor(Function() bench.Shown.Count = 2)
            Assert.Equal("Error|Connection with the instrument lost.", bench.Shown(1))
            ' Losing the link must stop both the port and the timer.
            Assert.False(bench.Form.SerialPort1.IsOpen OrElse bench.Form.Timer1.Enabled)
            Assert.Equal("START", bench.Form.BtnMeasure.Text)
            ' Plug recreates the same link, so a single START measures again once reconnected.
            bench.Plug()
            bench.Connect()
            bench.Measure()
        End Using
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheWindow()
        Using bench As New Bench()
            bench.Form.ExitToolStripMenuItem.PerformClick()
            ' Dispose then skips tearing down the form, because it is already disposed.
            Assert.True(bench.Form.IsDisposed)
        End Using
    End Sub
End Class
