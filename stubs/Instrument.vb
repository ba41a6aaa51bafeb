' Stand-in for the humidity and temperature transmitter, which is a device and can't be had here.
' It reads CR-terminated commands on standard input and answers CR-terminated lines on standard
' output from the state that it keeps; socat links it to a pseudo-terminal (see the README).
' Start: Instrument <model name> <firmware V-R>, for example: Instrument HD9817T2 1-20
Module Instrument
    ' The models that the program knows, and the firmware revision from which each one only takes
    ' calibration and unit commands in user calibration mode (version 1 throughout).
    ReadOnly ModelNames() As String = {"HD9817T1", "HD9817T1.1", "HD9817T2", "HD9817T3"}
    ReadOnly GateRevisions() As Byte = {&HF, &H6, &HA, &H9}

    Const SerialNumber As String = "17050042"
    Const FirmwareDate As String = "2016-11-03"
    Dim Model As Integer
    Dim FirmVer, FirmRev As Byte
    Dim Fahrenheit, UserCalMode As Boolean
    Dim FactoryCalDate As Date = #3/14/2017 9:30:00 AM#
    Dim UserCalDate As Date = #3/14/2017 9:30:00 AM#
    Dim Temperature As Double = 23.5
    Dim Humidity As Double = 45.0
    Dim Output As Stream
    ReadOnly SendLock As New Object

    Sub Main(ByVal args() As String)
        Model = Array.IndexOf(ModelNames, args(0))
        Dim firmware() As String = args(1).Split("-"c)
        FirmVer = CByte(firmware(0))
        FirmRev = CByte(firmware(1))
        Output = Console.OpenStandardOutput()
        ' Models 0 and 1 send a measurement once a second by themselves.
        Dim freeRunning As Threading.Timer = Nothing
        If Model < 2 Then freeRunning = New Threading.Timer(Sub(state) Send(Measurement()), Nothing, 1000, 1000)

        Dim input As Stream = Console.OpenStandardInput()
        Dim command As New StringBuilder()
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            If b = 13 Then
                Answer(command.ToString())
                command.Clear()
            ElseIf b <> 10 Then
                command.Append(ChrW(b))
            End If
        Loop
        GC.KeepAlive(freeRunning)
    End Sub

    ' Firmware at or above the gate revision takes calibration and unit commands only after
    ' "CAL USER ON"; older firmware doesn't know that command.
    Function Gated() As Boolean
        Return FirmVer > 1 OrElse (FirmVer = 1 AndAlso FirmRev >= GateRevisions(Model))
    End Function

    Sub Answer(ByVal command As String)
        Dim accepted As Boolean = Not Gated() OrElse UserCalMode
        If command = "p0" Then
            Send("&")
        ElseIf command = "G0" Then
            Send(ModelNames(Model))
        ElseIf command = "G2" Then
            Send("SN=" & SerialNumber)
        ElseIf command = "G3" Then
            Send("Firm.Ver=" & FirmVer & "-" & FirmRev)
        ElseIf command = "G4" Then
            Send("Firm.Date=" & FirmwareDate)
        ElseIf command = "GD" Then
            Send("F cal:   " & FactoryCalDate.ToString("yyyy-MM-dd HH:mm:ss"))
        ElseIf command = "GE" Then
            Send("U cal:   " & UserCalDate.ToString("yyyy-MM-dd HH:mm:ss"))
        ElseIf command = "CAL USER ON" AndAlso Gated() Then
            UserCalMode = True
            Send("USER CAL MODE ON")
        ElseIf command = "S0" AndAlso Model >= 2 Then
            Send(Measurement())
        ElseIf command.StartsWith("HA") OrElse command.StartsWith("HB") Then
            ' HA<value>|<time> or HB<value>|<time>; the time is YYMMDDHHMMSS, two hex digits each.
            Dim parts() As String = command.Substring(2).Split("|"c)
            Dim verdict As String = "ERR"
            If accepted Then
                Dim field(5) As Integer
                For i As Integer = 0 To 5
                    field(i) = Convert.ToInt32(parts(1).Substring(2 * i, 2), 16)
                Next
                UserCalDate = New Date(2000 + field(0), field(1), field(2), field(3), field(4), field(5))
                ' The probe sits in the reference, so it reads the reference value from now on.
                Humidity = Double.Parse(parts(0), CultureInfo.InvariantCulture)
                verdict = "&"
            End If
            If Model < 2 Then
                Send(command.Substring(0, 2) & parts(0), verdict)
            Else
                Send(verdict)
            End If
        ElseIf command = "U0" OrElse command = "U1" Then
            If accepted Then
                Fahrenheit = command = "U1"
                Send("&")
            Else
                Send("ERR")
            End If
        Else
            Send("ERR")
        End If
    End Sub

    Function Measurement() As String
        Dim shown As Double = If(Fahrenheit, Temperature * 9 / 5 + 32, Temperature)
        Return shown.ToString("0.0", CultureInfo.InvariantCulture) & If(Fahrenheit, "°F|", "°C|") & Humidity.ToString("0.0", CultureInfo.InvariantCulture)
    End Function

    Sub Send(ByVal ParamArray lines() As String)
        SyncLock SendLock
            For Each line As String In lines
                Dim bytes() As Byte = Encoding.UTF8.GetBytes(line & vbCr)
                Output.Write(bytes, 0, bytes.Length)
            Next
            Output.Flush()
        End SyncLock
    End Sub
End Module
