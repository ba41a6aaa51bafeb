' Drives a serial instrument from a Windows form: the user picks a COM port and the form opens it
' and identifies the instrument. It then offers live readings in Label_Tempe and Label_RH, two
' calibration points and a unit switch. Every exchange goes through BackgroundWorker1: a UI
' handler sets ReadInstrumentsState and starts the worker, DoWork writes the command for that
' state and reads one CR-terminated reply, and RunWorkerCompleted parses that reply on the UI
' thread for the same state. Multi-step sequences chain by having RunWorkerCompleted set the next
' state and restart the worker. Only one worker run can be active, so a start attempted while it
' is busy throws, is swallowed and that request is dropped. Instrument, Heading and
' IndiceStrumento are filled during identification and decide later command choices.
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Public Class Form1
    ''' <summary>
    ''' Holds identity data parsed from the identification replies; FirmVer and FirmRev are compared
    ''' with the firmware tables below to decide whether a command needs the CAL USER ON step first.
    ''' </summary>
    Structure InstrumentStruct
        Dim name As String
        Dim FactCalDate As Date
        Dim UserCalDate As Date
        Dim SerialNum As String
        Dim FirmVer As Byte
        Dim FirmRev As Byte
    End Structure

    ''' <summary>
    ''' States of the instrument exchange. RunWorkerCompleted walks ReadName through ReadUserCalDate
    ''' in declared order during identification and then returns to ReadNothing. Each Enable state
    ''' sends CAL USER ON and, on the reply USER CAL MODE ON, moves to the Write state that follows
    ''' it.
    ''' </summary>
    Private Enum ReadInstrumentSequence As Byte
        ReadNothing             ' command idle
        ReadName                ' interroga nome strumento
        ReadSerialNumber        ' interroga numero di serie dello strumento
        ReadFirmVer             ' interroga versione firmware
        ReadFirmDate            ' interroga giorno compilazione firmware
        ReadFactoryCalDate      ' interroga data calibrazione da fotrnitore
        ReadUserCalDate         ' interroga data calibrazione da utente
        ReadMeasure             ' ottiene misure istantanee
        EnableCalRh75           ' abilita calibrazione
        WriteCalRh75            ' invia comando di calibrazione
        EnableCalRh33           ' abilita calibrazione
        WriteCalRh33            ' invia comando di calibrazione
        EnableUnitSi            ' abilita cambiamento unità di misura
        WriteUnitSi             ' invia comando cambiamento di unità di misura
        EnableUnitImperial      ' abilita cambiamento unità di misura
        WriteUnitImperial       ' invia comando cambio uniità di misura
    End Enum

    ' variabili private

    Private ricevuto As String

    Private alterna As Boolean
    Private alterna_seriale As Boolean
    Private alterna_cal_mis As Boolean
    Private FlagWaitAnswer As Byte 'flag d'attesa tempo risposta strumento
    Private fg_start As Boolean 'flag di inzio manipolazione misure

    ''' <summary>
    ''' DoWork reads this value to pick the command and RunWorkerCompleted reads it again to pick
    ''' the parser, so both sides of one exchange agree only if no handler reassigns it while the
    ''' worker runs.
    ''' </summary>
    Private ReadInstrumentsState As ReadInstrumentSequence  ' variabile per macchina stati lettura strumento HD18
    ''' <summary>
    ''' Counts consecutive failed replies in the current identification step; it is reset on each
    ''' successful step and by close_serial, and the third failure in a row closes the port.
    ''' </summary>
    Private ReadRetryCounter As Byte ' counts number of read retries
    ''' <summary>
    ''' Collects the raw identification replies, one per line, and is shown in Dialog1 once the last
    ''' reply arrives.
    ''' </summary>
    Private Heading As String   ' variabile che contiene stringa salvataggio HEADER

    ''' <summary>
    ''' Position of the identified name in TabellaNomeStrumento, used to index the two firmware
    ''' tables; it stays at its previous value, initially 0, if the reply matches no entry.
    ''' </summary>
    Private IndiceStrumento As Byte
    ''' <summary>
    ''' The three tables share one index per model. A model skips the CAL USER ON step when its
    ''' firmware version equals the entry here and its revision is below the matching entry in
    ''' TabellaFirmRev.
    ''' </summary>
    Private TabellaFirmVer() As Byte = {&H1, &H1, &H1, &H1}
    Private TabellaFirmRev() As Byte = {&HF, &H6, &HA, &H9}
    ''' <summary>
    ''' Models at index 2 and 3 are polled during measurement by Timer1 with an S0 command; models
    ''' at index 0 and 1 get no command and are read back to back by restarting the worker.
    ''' </summary>
    Private TabellaNomeStrumento() As String = {"HD9817T1", "HD9817T1.1", "HD9817T2", "HD9817T3"}

    Dim Instrument As InstrumentStruct  ' variabile contenente le informazioni dello strumento

   
    ' MESSAGEBOX DI ERRORE NELLA CALIBRAZIONE
    Public Sub err_calibration()
        ' Shared error box for calibration and unit commands whose worker run could not be started
        ' or whose calibration enable step was refused.
        MessageBox.Show(TXT_LABEL(33), TXT_LABEL(40), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Fills ListBox1 with the port names present now and preselects the first; with no ports the
    ''' list stays empty and PortName keeps its previous value.
    ''' </summary>
    Public Sub Refresh_Com_List()
        ListBox1.Items.Clear()
        For Each sp As String In My.Computer.Ports.SerialPortNames
            ListBox1.Items.Add(sp)
        Next
        ' Count is used as a Boolean, so any nonzero count is true. Setting SelectedIndex also
        ' raises SelectedIndexChanged, which assigns the same PortName before the next line does.
        If ListBox1.Items.Count Then
            ListBox1.SelectedIndex = 0
            SerialPort1.PortName = ListBox1.Items(ListBox1.SelectedIndex)
        End If
        
    End Sub
    ' Funzione che formatta il valore del parametro orario nella stringa oraria 
    ' Tempo in esadecimmale -> YYMMDDHHMMSS
    Public Function formatta_orario(ByVal orario As Date) As String
        ' Each field becomes two uppercase hex digits, giving 12 characters; for instance an hour
        ' of 14 gives 0E and a minute of 5 gives 05. The year is reduced by 2000 first, so it
        ' stays two digits only while that offset is below 256.
        Return Format((orario.Year - 2000), "X2") & Format(orario.Month, "X2") & Format(orario.Day, "X2") & Format(orario.Hour, "X2") & Format(orario.Minute, "X2") & Format(orario.Second, "X2")
    End Function

    ''' <summary>
    ''' Stops timer-driven polling and sets the state to ReadNothing, which also ends the restart
    ''' loop of models 0 and 1 after the pass in flight. Clearing alterna keeps it in step, so the
    ''' next BtnMeasure press starts measuring again.
    ''' </summary>
    Private Sub close_measure()
        Timer1.Enabled = False
        alterna = False
        ReadInstrumentsState = ReadInstrumentSequence.ReadNothing    ' torna a macchina stati senza lettura richiesta
        GroupBox3.Enabled = True ' abilita gruppo selezione porta
        Label_Tempe.Text = ""
        Label_RH.Text = ""
        BtnMeasure.Text = TXT_LABEL(25)
        BtnMeasure.Image = My.Resources.Resources.play2
        Button5.Enabled = True
        SelectUnitToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Select_language is called first because every caption set below is read from TXT_LABEL.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        
        Me.Size = New Size(595, 270)
        Select_language()
        ' Panel1 sits 10 pixels right of Panel3, top-aligned with it; Button5_Click puts Panel2 in
        ' the same spot so the two views swap in place.
        Panel1.Location = New Point(Panel3.Width + Panel3.Location.X + 10, Panel3.Location.Y)
        Panel2.Visible = False

        GroupBox3.Text = TXT_LABEL(1)
        BtnOpenPort.Text = TXT_LABEL(2)
        BtnClosePort.Text = TXT_LABEL(3)
        BtnMeasure.Text = TXT_LABEL(25)
        Button5.Text = TXT_LABEL(24)
        GroupBox5.Text = TXT_LABEL(7)
        GroupBox4.Text = TXT_LABEL(6)
        GroupBox2.Text = TXT_LABEL(9)
        Button2.Text = TXT_LABEL(11)
        GroupBox1.Text = TXT_LABEL(8)
        Button1.Text = TXT_LABEL(10)

        FileToolStripMenuItem.Text = TXT_LABEL(12)
        ExitToolStripMenuItem.Text = TXT_LABEL(13)
        InstrumentToolStripMenuItem.Text = TXT_LABEL(14)
        InfoToolStripMenuItem.Text = TXT_LABEL(15)
        SelectUnitToolStripMenuItem.Text = TXT_LABEL(16)
        CToolStripMenuItem.Text = TXT_LABEL(17)
        ImperialToolStripMenuItem.Text = TXT_LABEL(18)
        ToolStripMenuItem1.Text = TXT_LABEL(19)
        AboutToolStripMenuItem.Text = TXT_LABEL(20)
        HelpManualToolStripMenuItem.Text = TXT_LABEL(27)

        ToolStripStatusLabel2.Text = TXT_LABEL(4)
        Me.Text = TXT_LABEL(26)

        Refresh_Com_List()

        ' Initial status-bar clock text; Timer2_Tick keeps it current.
        ToolStripStatusLabel1.Text = DateTime.Now

    End Sub

    ' DICHIARAZIONE FUNZIONE CHIUSURA PORTA
    Private Sub close_serial()
        Try
            If SerialPort1.IsOpen Then
                SerialPort1.Close()
            End If
        Catch ex As Exception

        End Try

        ToolStripStatusLabel2.BackColor = Color.Red
        ToolStripStatusLabel2.Text = TXT_LABEL(4)
        Me.Text = TXT_LABEL(26)
        InfoToolStripMenuItem.Enabled = False
        BtnOpenPort.Enabled = True
        BtnClosePort.Enabled = False
        ListBox1.Enabled = True    ' abilita gruppo selezione porta
        Button5.Enabled = False
        SelectUnitToolStripMenuItem.Enabled = False
        Panel1.Enabled = False
        Panel2.Enabled = False
        ReadRetryCounter = 0
    End Sub

    ''' <summary>
    ''' Keeps PortName in step with the selection; PortName can only change while the port is
    ''' closed, which holds because ListBox1 is disabled while the port is open.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        SerialPort1.PortName = ListBox1.Items(ListBox1.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Opens the port, sends p0 twice and then starts the identification chain at ReadName. Any
    ''' exception outside the inner Try blocks, such as a failing Open, lands in the outer Catch,
    ''' which re-enables the port list.
    ''' </summary>
    Private Sub BtnOpenPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpenPort.Click
        Try
            

            'Attenzione messa alla speranza
            If SerialPort1.IsOpen = False Then
                ListBox1.Enabled = False    ' disabilita gruppo selezione porta
                SerialPort1.Open()          ' apre la porta seriale

                'invio P0 per disinserimento spegnimento automatico
                SerialPort1.ReadTimeout = 1000
                ' Each p0 waits up to one second for a CR-terminated reply; a timeout is ignored,
                ' so the sequence goes on even when the instrument does not answer.
                SerialPort1.Write("p0" & vbCr)
                Debug.WriteLine("invia p0 " & My.Computer.Clock.TickCount.ToString)
                Try
                    SerialPort1.ReadTo(vbCr)
                Catch ex As TimeoutException
                End Try
                'invio di messa alla speranza
                SerialPort1.ReadTimeout = 1000
                SerialPort1.Write("p0" & vbCr)
                Debug.WriteLine("invia secondo p0 " & My.Computer.Clock.TickCount.ToString)
                Try
                    SerialPort1.ReadTo(vbCr)
                Catch ex As TimeoutException
                End Try
                ' Clears any late replies to p0, so the first ReadTo in DoWork sees the answer to
                ' G0 rather than leftover text.
                SerialPort1.DiscardInBuffer()
                SerialPort1.DiscardOutBuffer()

                ' Identification starts here; each successful step in RunWorkerCompleted advances
                ' to the next state and restarts the worker.
                ReadInstrumentsState = ReadInstrumentSequence.ReadName
                ToolStripStatusLabel2.BackColor = Color.Black
                ToolStripStatusLabel2.Text = TXT_LABEL(5)
                BtnOpenPort.Enabled = False
                Try
                    ' If the worker is somehow still busy, the start is dropped silently and
                    ' identification does not begin.
                    BackgroundWorker1.RunWorkerAsync()
                Catch ex As Exception
                End Try

            End If
        Catch
            MsgBox("COM not available")
            ListBox1.Enabled = True    ' abilita gruppo selezione porta
        End Try


    End Sub

    Private Sub BtnClosePort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClosePort.Click
        close_serial()
    End Sub

    ''' <summary>
    ''' Only enabled for models 2 and 3 during measurement. When the previous exchange is still
    ''' running, RunWorkerAsync throws and that tick is skipped.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            BackgroundWorker1.RunWorkerAsync()  ' Fa partire il colloquio con lo strumento tramite thread in background
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Toggles measurement with alterna: one press sets ReadMeasure and starts reading, the next
    ''' press calls close_measure.
    ''' </summary>
    Private Sub MisuraCalibrazione()

        fg_start = True
        alterna = alterna Xor True      ' Effettua complemento digitale di alterna
        If alterna = True Then
            ReadInstrumentsState = ReadInstrumentSequence.ReadMeasure
            GroupBox3.Enabled = False ' disabilita gruppo selezione porta
            BtnMeasure.Text = TXT_LABEL(21)
            BtnMeasure.Image = My.Resources.Resources.stop2
            Button5.Enabled = False
            SelectUnitToolStripMenuItem.Enabled = False

            ' Models 2 and 3 are polled by Timer1 ticks; the other models start one worker run
            ' here and keep going by restarting it from RunWorkerCompleted.
            If (Instrument.name = TabellaNomeStrumento(3) Or Instrument.name = TabellaNomeStrumento(2)) Then
                Timer1.Enabled = True
            Else
                Try
                    BackgroundWorker1.RunWorkerAsync()  ' Fa partire il colloquio con lo strumento tramite thread in background
                Catch ex As Exception
                End Try
            End If
        Else
            close_measure()
        End If

    End Sub

    Private Sub BtnMeasure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMeasure.Click
        MisuraCalibrazione()
    End Sub


    ''' <summary>
    ''' Runs on a pool thread: it discards unread input, writes the command for the current state
    ''' and reads the reply. The reply goes back through e.Result; on a read timeout the method
    ''' returns without setting it, so RunWorkerCompleted gets Nothing. Any other exception surfaces
    ''' there as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim rx As String

        ' Discarding first means each reply is read fresh after its own command, and any line that
        ' arrived between exchanges is lost.
        SerialPort1.DiscardInBuffer()
        ' Set on every run before any write, so commands and replies are converted as UTF-8.
        SerialPort1.Encoding = Encoding.UTF8
        Select Case ReadInstrumentsState
            Case ReadInstrumentSequence.ReadName    ' interroga nome strumento
                Debug.WriteLine("invia G0 " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("G0" & vbCr)
            ' Only models 2 and 3 receive S0; for the others nothing is written and the read below
            ' takes whatever line arrives next within 1.5 seconds.
            Case ReadInstrumentSequence.ReadMeasure
                SerialPort1.ReadTimeout = 1500
                If (Instrument.name = TabellaNomeStrumento(3) Or Instrument.name = TabellaNomeStrumento(2)) Then
                    Debug.WriteLine("invia S0 " & My.Computer.Clock.TickCount.ToString)
                    SerialPort1.Write("S0" & vbCr)
                End If
            Case ReadInstrumentSequence.ReadSerialNumber    ' interroga numero seriale strumento
                Debug.WriteLine("invia G2 " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("G2" & vbCr)
            Case ReadInstrumentSequence.ReadFirmVer         ' interroga versione firmware
                Debug.WriteLine("invia G3 " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("G3" & vbCr)
            Case ReadInstrumentSequence.ReadFirmDate        ' interroga data rilascio firmware
                Debug.WriteLine("invia G4 " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("G4" & vbCr)
            Case ReadInstrumentSequence.ReadFactoryCalDate  ' interroga data calibrazione fornitore
                Debug.WriteLine("invia GD " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("GD" & vbCr)
            Case ReadInstrumentSequence.ReadUserCalDate     ' interroga data calibrazione utente
                Debug.WriteLine("invia GE " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("GE" & vbCr)
            ' All four enable states send the same command; the state alone tells
            ' RunWorkerCompleted which Write step comes next.
            Case ReadInstrumentSequence.EnableCalRh75, ReadInstrumentSequence.EnableCalRh33, ReadInstrumentSequence.EnableUnitSi, ReadInstrumentSequence.EnableUnitImperial   ' abilita calibrazione
                Debug.WriteLine("invia CAL USER ON " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("CAL USER ON" & vbCr)
            Case ReadInstrumentSequence.WriteCalRh75        ' invio calibrazione HA 75.0
                SerialPort1.ReadTimeout = 1500
                ' The set point is scaled by ten and rounded to an integer, then a dot is inserted
                ' after the second digit: 75.0 gives 750, then 75.0, and the command HA75.0
                ' followed by a bar and the hex time. The dot lands before the last digit only for
                ' three-digit results, values from 10.0 to 99.9. Fewer than two digits make Insert
                ' throw, which reaches RunWorkerCompleted as e.Error.
                Dim n As String
                n = Convert.ToInt32(NumericUpDown1.Value * 10)
                n = n.Insert(2, ".")
                Dim comstr As String
                comstr = "HA" & n
                comstr = comstr & "|" & formatta_orario(DateTime.Now) & vbCr
                Debug.WriteLine("invia " & comstr & " " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.Write(comstr)
            Case ReadInstrumentSequence.WriteCalRh33        ' invio calibrazione HB 33.0
                SerialPort1.ReadTimeout = 1500
                ' Same encoding as the HA command, taking NumericUpDown2 and the HB prefix.
                Dim n As String
                n = Convert.ToInt32(NumericUpDown2.Value * 10)
                n = n.Insert(2, ".")
                Dim comstr As String
                comstr = "HB" & n
                comstr = comstr & "|" & formatta_orario(DateTime.Now) & vbCr
                Debug.WriteLine("invia " & comstr & " " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.Write(comstr)
            Case ReadInstrumentSequence.WriteUnitSi     ' invio comando cambiamento di unità di misura in Si
                Debug.WriteLine("invia U0 " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("U0" & vbCr)
            Case ReadInstrumentSequence.WriteUnitImperial     ' invio comando cambiamento di unità di misura in imperiale
                Debug.WriteLine("invia U1 " & My.Computer.Clock.TickCount.ToString)
                SerialPort1.ReadTimeout = 1500
                SerialPort1.Write("U1" & vbCr)
        End Select

        Try

            ' For a calibration write to a model other than 2 and 3, two CR-terminated lines are
            ' read and joined without a separator; every other exchange reads one line.
            If ((ReadInstrumentsState = ReadInstrumentSequence.WriteCalRh75) Or (ReadInstrumentsState = ReadInstrumentSequence.WriteCalRh33)) And _
                    Not (Instrument.name = TabellaNomeStrumento(3) Or Instrument.name = TabellaNomeStrumento(2)) Then
                rx = SerialPort1.ReadTo(vbCr)
                rx = rx & SerialPort1.ReadTo(vbCr)
            Else
                rx = SerialPort1.ReadTo(vbCr)
            End If

            e.Result = rx   ' passa il valore letto al thread principale
        Catch ex As TimeoutException
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after each worker run. Identification states retry up to three times,
    ''' restarting the worker after each miss; enable states chain into their Write state; write
    ''' states show a result box; ReadMeasure updates the labels.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' An exception in DoWork other than a read timeout, such as a write on a port that has
        ' gone away, stops polling, shows the error and resets both the measurement and the port
        ' UI.
        If Not e.Error Is Nothing Then
            Timer1.Enabled = False
            MessageBox.Show(TXT_LABEL(45), TXT_LABEL(40), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            close_measure()
            close_serial()
            Exit Sub        ' errore di collegamento porta interrotto
        End If

        If e.Cancelled Then
            MsgBox("Cancelled")
            Exit Sub
        End If
        
        Dim index As Integer

        Try
            Select Case ReadInstrumentsState
                Case ReadInstrumentSequence.ReadName    ' interroga nome strumento                 
                    Try
                        Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                        ' A missing reply makes e.Result Nothing, and ToString then throws into
                        ' the Catch below, which counts the attempt the same way as a wrong reply.
                        If e.Result.ToString.Contains("HD9817") Then
                            Instrument.name = e.Result
                            Heading = e.Result & vbCrLf
                            ' Picks the table index whose name equals the reply exactly; a reply
                            ' that contains the expected prefix but matches no entry leaves
                            ' IndiceStrumento unchanged.
                            For i As Byte = 0 To 3
                                If Instrument.name = TabellaNomeStrumento(i) Then
                                    IndiceStrumento = i         ' inizilizza indice strumento
                                End If
                            Next
                            ReadInstrumentsState = ReadInstrumentSequence.ReadSerialNumber
                            ReadRetryCounter = 0

                            ' Retrigger background worker for next state
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex As Exception
                            End Try
                        Else
                            ' Three wrong or missing replies in a row close the port; until then
                            ' the same command is sent again. Example: miss, miss, miss gives
                            ' counts 1, 2, 3, and close_serial runs on the third.
                            ReadRetryCounter += 1
                            If ReadRetryCounter = 3 Then
                                close_serial()
                            Else
                                ' Retrigger background worker to read status again
                                Try
                                    BackgroundWorker1.RunWorkerAsync()
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ReadRetryCounter += 1
                        If ReadRetryCounter = 3 Then
                            close_serial()
                        Else
                            ' Retrigger background worker to read status again
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex1 As Exception
                            End Try
                        End If
                    End Try
                Case ReadInstrumentSequence.ReadSerialNumber    ' interroga numero seriale strumento   
                    Try
                        Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                        If e.Result.ToString.Contains("SN=") Then
                            ' Drops the first three characters, the length of SN=; Contains does
                            ' not check position, so this yields the number only when the reply
                            ' starts with SN=.
                            Instrument.SerialNum = e.Result.ToString.Substring(3)
                            Heading &= e.Result & vbCrLf
                            ReadInstrumentsState = ReadInstrumentSequence.ReadFirmVer
                            ReadRetryCounter = 0
                            ' Retrigger background worker for next state
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex As Exception
                            End Try
                        Else
                            ReadRetryCounter += 1
                            If ReadRetryCounter = 3 Then
                                close_serial()
                            Else
                                ' Retrigger background worker to read status again
                                Try
                                    BackgroundWorker1.RunWorkerAsync()
                                Catch ex1 As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ReadRetryCounter += 1
                        If ReadRetryCounter = 3 Then
                            close_serial()
                        Else
                            ' Retrigger background worker to read status again
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex1 As Exception
                            End Try
                        End If
                    End Try
                Case ReadInstrumentSequence.ReadFirmVer  ' interroga versione firmware
                    Try
                        Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                        If e.Result.ToString.Contains("Firm.Ver") Then
                            Heading &= e.Result & vbCrLf
                            ' Takes the text after the first = and splits it on -; a reply ending
                            ' in =1-6 gives FirmVer 1 and FirmRev 6. A missing part or a number
                            ' above 255 throws, which counts as a failed attempt.
                            Dim ver As String() = e.Result.ToString.Split("="c)(1).Split("-"c)
                            Instrument.FirmVer = CByte(ver(0))
                            Instrument.FirmRev = CByte(ver(1))
                            ReadInstrumentsState = ReadInstrumentSequence.ReadFirmDate
                            ReadRetryCounter = 0
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex As Exception
                            End Try
                        Else
                            ReadRetryCounter += 1
                            If ReadRetryCounter = 3 Then
                                close_serial()
                            Else
                                Try
                                    BackgroundWorker1.RunWorkerAsync()
                                Catch ex1 As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ReadRetryCounter += 1
                        If ReadRetryCounter = 3 Then
                            close_serial()
                        Else
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex1 As Exception
                            End Try
                        End If
                    End Try
                Case ReadInstrumentSequence.ReadFirmDate  ' interroga data rilascio firmware
                    Try
                        Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                        If e.Result.ToString.Contains("Firm.Date") Then
                            Heading &= e.Result & vbCrLf
                            ReadInstrumentsState = ReadInstrumentSequence.ReadFactoryCalDate
                            ReadRetryCounter = 0
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex As Exception
                            End Try
                        Else
                            ReadRetryCounter += 1
                            If ReadRetryCounter = 3 Then
                                close_serial()
                            Else
                                Try
                                    BackgroundWorker1.RunWorkerAsync()
                                Catch ex1 As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ReadRetryCounter += 1
                        If ReadRetryCounter = 3 Then
                            close_serial()
                        Else
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex1 As Exception
                            End Try
                        End If
                    End Try
                Case ReadInstrumentSequence.ReadFactoryCalDate
                    Try
                        Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                        If e.Result.ToString.Contains("F cal:") Then
                            ' Skips the first nine characters and converts the rest to Date by
                            ' implicit conversion; text that does not parse as a date throws and
                            ' counts as a failed attempt.
                            Instrument.FactCalDate = e.Result.ToString.Substring(9)
                            Heading &= e.Result & vbCrLf
                            ' Expands the label only in the collected text; the date was already
                            ' taken from the raw reply.
                            Heading = Heading.Replace("F cal", "Factory cal")
                            ReadInstrumentsState = ReadInstrumentSequence.ReadUserCalDate
                            ReadRetryCounter = 0
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex As Exception
                            End Try
                        Else
                            ReadRetryCounter += 1
                            If ReadRetryCounter = 3 Then
                                close_serial()
                            Else
                                Try
                                    BackgroundWorker1.RunWorkerAsync()
                                Catch ex1 As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ReadRetryCounter += 1
                        If ReadRetryCounter = 3 Then
                            close_serial()
                        Else
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex1 As Exception
                            End Try
                        End If
                    End Try
                Case ReadInstrumentSequence.ReadUserCalDate
                    Try
                        Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                        If e.Result.ToString.Contains("U cal:") Then
                            ' Same nine-character skip and implicit Date conversion as the factory
                            ' date; a parse failure counts as a failed attempt here too.
                            Instrument.UserCalDate = e.Result.ToString.Substring(9)
                            Heading &= e.Result & vbCrLf
                            Heading = Heading.Replace("U cal", "User cal")

                            ' End of identification: the state returns to idle, so no further
                            ' worker run is started, and the controls that need a known instrument
                            ' are enabled.
                            ReadInstrumentsState = ReadInstrumentSequence.ReadNothing
                            ReadRetryCounter = 0
                            ' Name and serial number are appended to the title; close_serial
                            ' restores the plain title.
                            Me.Text = Me.Text & " - " & Instrument.name & " - " & Instrument.SerialNum
                            BtnClosePort.Enabled = True
                            Button5.Enabled = True      ' abilita pulsante calibrazioni
                            Panel1.Enabled = True
                            Panel2.Enabled = True       ' abilita pulsanti calibrazioni
                            SelectUnitToolStripMenuItem.Enabled = True      ' abilita selezione unità di misura
                            ToolStripStatusLabel2.BackColor = Color.ForestGreen
                            ToolStripStatusLabel2.Text = TXT_LABEL(22)
                            InfoToolStripMenuItem.Enabled = True

                            ' The Info menu item reopens Dialog1 later.
                            Dialog1.TextBox1.Text = Heading
                            Dialog1.ShowDialog(Me)

                        Else
                            ReadRetryCounter += 1
                            If ReadRetryCounter = 3 Then
                                close_serial()
                            Else
                                Try
                                    BackgroundWorker1.RunWorkerAsync()
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ReadRetryCounter += 1
                        If ReadRetryCounter = 3 Then
                            close_serial()
                        Else
                            Try
                                BackgroundWorker1.RunWorkerAsync()
                            Catch ex1 As Exception
                            End Try
                        End If
                    End Try
                Case ReadInstrumentSequence.EnableCalRh75   ' abilita calibrazione
                    Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                    ' The reply must equal USER CAL MODE ON exactly; anything else shows the
                    ' calibration error and the state stays at EnableCalRh75 with no further run.
                    If e.Result.ToString = "USER CAL MODE ON" Then
                        ReadInstrumentsState = ReadInstrumentSequence.WriteCalRh75
                        Try
                            BackgroundWorker1.RunWorkerAsync()
                        Catch ex As Exception
                        End Try
                    Else
                        err_calibration()
                    End If
                    Exit Select
                Case ReadInstrumentSequence.WriteCalRh75        ' invio calibrazione HA
                    Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                    ' The reply is only logged. Whenever a reply arrived, the state returns to
                    ' idle and the success box is shown.
                    ReadInstrumentsState = ReadInstrumentSequence.ReadNothing

                    MessageBox.Show(TXT_LABEL(34) & NumericUpDown1.Value & TXT_LABEL(35), TXT_LABEL(36))
                Case ReadInstrumentSequence.EnableCalRh33   ' abilita calibrazione
                    Debug.WriteLine(e.Result.ToString)
                    If e.Result.ToString = "USER CAL MODE ON" Then
                        ReadInstrumentsState = ReadInstrumentSequence.WriteCalRh33
                        Try
                            BackgroundWorker1.RunWorkerAsync()
                        Catch ex As Exception
                        End Try
                    Else
                        err_calibration()
                    End If
                    Exit Select

                Case ReadInstrumentSequence.WriteCalRh33        ' invio calibrazione HB
                    Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                    ReadInstrumentsState = ReadInstrumentSequence.ReadNothing
                    MessageBox.Show(TXT_LABEL(34) & NumericUpDown2.Value & TXT_LABEL(35), TXT_LABEL(36))
                ' Same handshake as the calibration enable states, but a refusal shows the
                ' unit-change error instead.
                Case ReadInstrumentSequence.EnableUnitSi
                    Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                    If e.Result.ToString = "USER CAL MODE ON" Then
                        ReadInstrumentsState = ReadInstrumentSequence.WriteUnitSi
                        Try
                            BackgroundWorker1.RunWorkerAsync()
                        Catch ex As Exception

                        End Try
                    Else
                        MessageBox.Show(TXT_LABEL(39), TXT_LABEL(40), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Case ReadInstrumentSequence.EnableUnitImperial
                    Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                    If e.Result.ToString = "USER CAL MODE ON" Then
                        ReadInstrumentsState = ReadInstrumentSequence.WriteUnitImperial
                        Try
                            BackgroundWorker1.RunWorkerAsync()
                        Catch ex As Exception

                        End Try
                    Else
                        MessageBox.Show(TXT_LABEL(39), TXT_LABEL(40), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                ' A reply containing & counts as accepted; any other reply shows the unit-change
                ' error. The state returns to idle either way.
                Case ReadInstrumentSequence.WriteUnitSi, ReadInstrumentSequence.WriteUnitImperial   ' risposta invio comando cambamento unità di misura
                    Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                    ReadInstrumentsState = ReadInstrumentSequence.ReadNothing
                    If e.Result.ToString.Contains("&") Then
                        MessageBox.Show(TXT_LABEL(37), TXT_LABEL(38), MessageBoxButtons.OK, MessageBoxIcon.Information) ' comando ricevuto correttamente
                    Else
                        MessageBox.Show(TXT_LABEL(39), TXT_LABEL(40), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Case ReadInstrumentSequence.ReadMeasure     ' interroga lettura variabile
                    ' This restart keeps measurement going for index 0 and 1. The loop ends once
                    ' the state is no longer ReadMeasure, because a pass in any other state
                    ' restarts nothing. It comes before the reply is read, so a timeout or a
                    ' reply that fails below doesn't end the loop.
                    If Instrument.name = TabellaNomeStrumento(0) Or Instrument.name = TabellaNomeStrumento(1) Then
                        Try

                            BackgroundWorker1.RunWorkerAsync()  ' Leggi valore
                        Catch ex As Exception
                        End Try
                    End If
                    Debug.WriteLine(e.Result.ToString & " " & My.Computer.Clock.TickCount.ToString)
                    Dim parser As String()
                    ' The reply holds fields separated by |: the first is the temperature with its
                    ' unit, the second goes to Label_RH unchanged. A reply with no | makes
                    ' parser(1) throw, and the outer Catch clears both labels.
                    parser = Split(e.Result, "|")
                    ' estrai temperatura
                    If BtnMeasure.Text = TXT_LABEL(21) Then
                        Label_Tempe.Text = parser(0)
                        ' The unit letter sets the group caption, and Remove drops the character
                        ' before the letter and everything after it: 23.5 C has C at index 5, and
                        ' Remove(4) leaves 23.5. C is tested first, so F is used only when no C is
                        ' present.
                        If Me.Label_Tempe.Text.Contains("C") Then
                            index = Me.Label_Tempe.Text.IndexOf("C")
                            GroupBox4.Text = TXT_LABEL(6) & " [°C]"
                            Me.Label_Tempe.Text = Me.Label_Tempe.Text.Remove(index - 1)
                        ElseIf Me.Label_Tempe.Text.Contains("F") Then
                            index = Me.Label_Tempe.Text.IndexOf("F")
                            GroupBox4.Text = TXT_LABEL(6) & " [°F]"
                            Me.Label_Tempe.Text = Me.Label_Tempe.Text.Remove(index - 1)
                        End If
                        ' estrai DPC
                        Label_RH.Text = parser(1)

                    End If
            End Select
        Catch ex As Exception
            ' Any failure in a state without its own Catch, including a Nothing result, ends here
            ' and blanks the measurement labels.
            Label_Tempe.Text = ""
            Label_RH.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Swaps Panel1 and Panel2 in the same place, toggling between the measurement view and the
    ''' calibration view.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        alterna_cal_mis = alterna_cal_mis Xor True
        If alterna_cal_mis = True Then
            Panel2.Location = New Point(Panel3.Width + Panel3.Location.X + 10, Panel3.Location.Y)
            Panel2.Visible = True
            Panel1.Visible = False
            Button5.Text = TXT_LABEL(23)
            Button5.Image = My.Resources.Resources.gauge
        Else
            Panel2.Visible = False
            Panel1.Visible = True
            Button5.Text = TXT_LABEL(24)
            Button5.Image = My.Resources.Resources.wrench

        End If
    End Sub

    ''' <summary>
    ''' After confirmation it enables Button2 for the second point and starts the first-point
    ''' calibration, with or without the CAL USER ON step as the firmware tables decide.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MessageBox.Show(TXT_LABEL(41), TXT_LABEL(42), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Button2.Enabled = True
            ' With the firmware version equal to the model's table entry and the revision below
            ' its entry, the write goes out directly; otherwise the enable handshake comes first.
            ' Example: if the entry pair were 1 and 6, firmware 1-5 would write directly while 1-6
            ' or 2-5 would go through the handshake.
            If Instrument.FirmVer = TabellaFirmVer(IndiceStrumento) And Instrument.FirmRev < TabellaFirmRev(IndiceStrumento) Then
                ReadInstrumentsState = ReadInstrumentSequence.WriteCalRh75
            Else
                ReadInstrumentsState = ReadInstrumentSequence.EnableCalRh75
            End If

            ' If the worker is still busy, for instance with a measurement, RunWorkerAsync throws
            ' and the calibration error is shown; the state set above stays in place.
            Try
                BackgroundWorker1.RunWorkerAsync()
            Catch ex As Exception
                err_calibration()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Second calibration point, same flow as Button1 but with the HB command and NumericUpDown2.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If MessageBox.Show(TXT_LABEL(43), TXT_LABEL(44), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            ReadInstrumentsState = ReadInstrumentSequence.WriteCalRh33
            If Instrument.FirmVer = TabellaFirmVer(IndiceStrumento) And Instrument.FirmRev < TabellaFirmRev(IndiceStrumento) Then
                ReadInstrumentsState = ReadInstrumentSequence.WriteCalRh33
            Else
                ReadInstrumentsState = ReadInstrumentSequence.EnableCalRh33
            End If
            Try
                BackgroundWorker1.RunWorkerAsync()
            Catch ex As Exception
                err_calibration()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the status-bar clock on each tick.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ToolStripStatusLabel1.Text = DateTime.Now
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.ShowDialog(Me)
    End Sub

    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click
        Dialog1.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Opens the manual from a folder next to the executable with the system's default handler; a
    ''' failure shows a warning instead of propagating.
    ''' </summary>
    Private Sub HelpManualToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpManualToolStripMenuItem.Click
        Try
            'apre il manuale d'uso
            System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\Help_HD9817TC\Home.htm")
        Catch ex As Exception
            MessageBox.Show(TXT_LABEL(31), TXT_LABEL(40), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same firmware-based choice as the calibration buttons; a busy worker shows the calibration
    ''' error box.
    ''' </summary>
    Private Sub CToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CToolStripMenuItem.Click
        If Instrument.FirmVer = TabellaFirmVer(IndiceStrumento) And Instrument.FirmRev < TabellaFirmRev(IndiceStrumento) Then
            ReadInstrumentsState = ReadInstrumentSequence.WriteUnitSi
        Else
            ReadInstrumentsState = ReadInstrumentSequence.EnableUnitSi
        End If

        Try
            BackgroundWorker1.RunWorkerAsync()
        Catch ex As Exception
            err_calibration()
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of CToolStripMenuItem_Click for the imperial unit command U1.
    ''' </summary>
    Private Sub ImperialToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImperialToolStripMenuItem.Click
        If Instrument.FirmVer = TabellaFirmVer(IndiceStrumento) And Instrument.FirmRev < TabellaFirmRev(IndiceStrumento) Then
            ReadInstrumentsState = ReadInstrumentSequence.WriteUnitImperial
        Else
            ReadInstrumentsState = ReadInstrumentSequence.EnableUnitImperial
        End If

        Try
            BackgroundWorker1.RunWorkerAsync()
        Catch ex As Exception
            err_calibration()
        End Try

    End Sub

End Class
