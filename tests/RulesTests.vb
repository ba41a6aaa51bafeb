' The rules that the jobs rest on: the firmware gate, the retry rule, replies that the program
' rejects, the time stamp of a calibration and the choice of the dictionary.
Public Class RulesTests

    ' A scripted instrument of model HD9817T2 (gate at firmware 1-10): it answers the
    ' identification and hands every other command to other ("&" without it).
    Private Shared Function Instrument(ByVal firmware As String, Optional ByVal other As Func(Of String, String) = Nothing) As Func(Of String, String)
        ' Identification commands return early; every other command falls through to the last
        ' line.
        Return Function(command)
                   Select Case command
                       Case "G0" : Return "HD9817T2"
                       Case "G2" : Return "SN=1"
                       Case "G3" : Return "Firm.Ver=" & firmware
                       Case "G4" : Return "Firm.Date=2020-01-01"
                       Case "GD" : Return "F cal:   2020-01-01"
                       Case "GE" : Return "U cal:   2020-01-02"
                   End Select
                   Return If(other Is Nothing, "&", other(command))
               End Function
    End Function

    <Fact>
    Public Sub FirmwareGate_OldWritesAtOnce_NewerAsksForUserModeFirst_ARefusalShowsTheError()
        ' 1-9 is below the gate, so HA follows the identification directly; its time is six fields
        ' of two hex digits each, twelve digits in all.
        Using old As New Bench(reply:=Instrument("1-9"))
            Assert.Matches("^HA75\.0\|[0-9A-F]{12}$", old.Calibrate75())
        End Using
        ' The same gate rule applies to a scripted peer: from 1-10 on, "CAL USER ON" has to come
        ' before HA.
        Using newer As New Bench(reply:=Instrument("1-10", Function(command) If(command = "CAL USER ON", "USER CAL MODE ON", "&")))
            Assert.Matches("^CAL USER ON HA75\.0\|[0-9A-F]{12}$", newer.Calibrate75())
        End Using
        ' When "CAL USER ON" gets ERR, no HA is sent and the third window reports the failure.
        Using refused As New Bench(reply:=Instrument("2-0", Function(command) "ERR"))
            Assert.Equal("CAL USER ON", refused.Calibrate75())
            Assert.Equal("Error|Calibration failed.", refused.Shown(2))
        End Using
    End Sub

    <Fact>
    Public Sub RetryRule_CountsTheFailuresOfEachStepApart()
        Dim tries As New Dictionary(Of String, Integer)
        Dim failTwice As Func(Of String, String) = Instrument("1-9")
        ' Tries are counted per command text, so one step's failures do not use up another's.
        Using bench As New Bench(reply:=Function(command)
                                            tries(command) = If(tries.ContainsKey(command), tries(command), 0) + 1
                                            ' Each step fails twice; the date steps once by giving no reply at all.
                                            If tries(command) = 2 AndAlso "G4 GD GE".Contains(command) Then Return Nothing
                                            ' The first two tries get "?" and the third gets the
                                            ' proper answer.
                                            Return If(tries(command) <= 2, "?", failTwice(command))
                                        End Function)
            bench.Connect()
            Assert.Equal(Color.ForestGreen, bench.Form.ToolStripStatusLabel2.BackColor)
            ' GE is asked three times: two failures, then success.
            Assert.Equal(3, tries("GE"))
        End Using
    End Sub

    <Fact>
    Public Sub RejectedReplies_AMeasurementWithoutBarClearsTheLabels_AUnitReplyWithoutAmpersandShowsTheError()
        Dim readings As New Queue(Of String)({"23.5°C|45.0", "23.5°C"})
        ' The first S0 gets a proper reading, the second gets one with no bar, and any later S0
        ' gets no reply; every other command gets ERR.
        Using bench As New Bench(reply:=Instrument("1-9", Function(command) If(command = "S0", If(readings.Count > 0, readings.Dequeue(), Nothing), "ERR")))
            bench.Connect()
            bench.Measure()
            Bench.WaitFor(Function() bench.Form.Label_RH.Text = "" AndAlso bench.Form.Label_Tempe.Text = "")
            ' Measuring is stopped before the unit command is sent.
            bench.Form.BtnMeasure.PerformClick()
            bench.Form.ImperialToolStripMenuItem.PerformClick()
            Bench.WaitFor(Function() bench.Shown.Count = 2)
            Assert.Equal("Error|Command not accepted.", bench.Shown(1))
        End Using
    End Sub

    <Fact>
    Public Sub TimeStamp_WritesEachFieldAsTwoHexDigitsFromTheYear2000()
        Using form As New Form1()
            ' 2024 − 2000 = 24 = 18, then 12 = 0C, 31 = 1F, 23 = 17, 59 = 3B and 7 = 07.
            Assert.Equal("180C1F173B07", form.formatta_orario(New Date(2024, 12, 31, 23, 59, 7)))
        End Using
    End Sub

    <Theory>
    <InlineData("it-IT", "CONNETTI")>
    <InlineData("de-DE", "VERBINDEN")>
    <InlineData("es-ES", "CONECTAR")>
    <InlineData("es-MX", "CONECTAR")>
    <InlineData("fr-FR", "CONNECTER")>
    <InlineData("en-GB", "CONNECT")>
    <InlineData("ja-JP", "CONNECT")>
    Public Sub Language_PicksTheDictionaryOfTheSystemLanguageAndEnglishForOthers(ByVal culture As String, ByVal connect As String)
        ' The culture is restored afterwards, so later tests on this thread do not inherit it.
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
            ' Select_language reads the thread culture: es-MX gets the Spanish dictionary like
            ' es-ES, and ja-JP falls back to English.
            Select_language()
            Assert.Equal(connect, TXT_LABEL(2))
            ' Entry 28 is empty and entry 45 is filled in every dictionary tested, which pins the
            ' table's layout.
            Assert.Equal("", TXT_LABEL(28))
            Assert.NotEqual("", TXT_LABEL(45))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub
End Class
