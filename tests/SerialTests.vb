''' <summary>
''' The telemetry device stand-in (stubs/telemetry-device.sh): a pseudo-terminal pair, one end for
''' the form and one that lines are sent into.
''' </summary>
Public Class TelemetryDevice
    Implements IDisposable

    ''' <summary>
    ''' Climbs four folders up from the test assembly's base folder to reach
    ''' stubs/telemetry-device.sh.
    ''' </summary>
    Private ReadOnly script As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "telemetry-device.sh"))
    ''' <summary>
    ''' Each fixture gets a new random folder under the temp path, which holds the two ends the
    ''' script is told about.
    ''' </summary>
    Private ReadOnly folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Public ReadOnly Port As String = IO.Path.Combine(folder, "port")
    Private ReadOnly device As String = IO.Path.Combine(folder, "device")
    Private ReadOnly pair As Process

    Public Sub New()
        IO.Directory.CreateDirectory(folder)
        ' The start process stays running while the pair is in use, and Dispose kills it.
        pair = Run("start")
        Dim started As DateTime = DateTime.Now
        ' Polls every 20 ms for up to five seconds until both ends exist, so no form tries to open
        ' a port that is not there yet.
        While Not IO.File.Exists(Port) OrElse Not IO.File.Exists(device)
            If DateTime.Now - started > TimeSpan.FromSeconds(5) Then Throw New TimeoutException("socat made no pseudo-terminal pair")
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public Sub Send(ParamArray lines As String())
        ' Each line is wrapped in single quotes so that bash passes it as one argument, tabs
        ' included.
        Using sender As Process = Run("send " & String.Join(" ", lines.Select(Function(line) "'" & line & "'")))
            sender.WaitForExit()
        End Using
    End Sub

    Private Function Run(arguments As String) As Process
        Dim start As New ProcessStartInfo("bash", "'" & script & "' " & arguments) With {.UseShellExecute = False}
        ' The script learns both ends through these environment variables rather than through its
        ' arguments.
        start.EnvironmentVariables("TELEMETRY_PORT") = Port
        start.EnvironmentVariables("TELEMETRY_DEVICE") = device
        Return Process.Start(start)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The pair is ended before the folder holding its ends is deleted.
        pair.Kill()
        pair.WaitForExit()
        pair.Dispose()
        IO.Directory.Delete(folder, True)
    End Sub
End Class

''' <summary>
''' Through IClassFixture, xUnit builds one TelemetryDevice for all tests in this class and disposes
''' it after the last one, so every test shares one pseudo-terminal pair.
''' </summary>
Public Class SerialTests
    Implements IClassFixture(Of TelemetryDevice)

    Private ReadOnly device As TelemetryDevice

    Public Sub New(device As TelemetryDevice)
        Me.device = device
    End Sub

    ''' <summary>A telemetry line: raw V and raw C 1000, both raw temperatures 512.</summary>
    Private Shared Function Telemetry(lap As Integer, lapTime As Integer) As String
        ' The fields follow the order Form1 parses: marker, serial, lap, lap time, rpm, then the
        ' four raw counts.
        Return String.Join(vbTab, "@", "S1", lap, lapTime, 500, 1000, 1000, 512, 512)
    End Function

    ''' <summary>Runs the form's messages until the condition holds, for five seconds at most.</summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim started As DateTime = DateTime.Now
        While Not condition() AndAlso DateTime.Now - started < TimeSpan.FromSeconds(5)
            ' DoEvents lets the form handle the work queued for this thread while the test waits;
            ' a plain sleep would hold that work back.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' Checking once more after the loop turns a timeout into a failed assertion.
        Assert.True(condition())
    End Sub

    Private Function OpenedForm() As Form1
        Dim form As New Form1()
        form.Show()
        ' The pseudo-terminal is given as a path typed into the box, not chosen by index from the
        ' list.
        form.ComboBoxComPort.Text = device.Port
        form.ButtonOpen.PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub OpenRecordsRunsAndLapsAndCloseReleasesPortAndDatabase()
        Using folder As New WorkFolder(), form As Form1 = OpenedForm()
            Assert.True(form.SerialPort1.IsOpen)
            Assert.False(form.ButtonOpen.Enabled)
            Assert.True(form.ButtonClose.Enabled)

            ' Lap 2 arrives twice and then lap 1: the repeated lap 2 stores nothing, and the drop
            ' back to lap 1 starts run 2, giving three rows and two runs.
            device.Send(Telemetry(1, 100), Telemetry(2, 200), Telemetry(2, 999), Telemetry(1, 300))
            WaitFor(Function() folder.Rows("select * from t_logdata").Count = 3)
            Assert.Equal({"1|1|S1|100|500|269|49", "1|2|S1|200|500|269|49", "2|1|S1|300|500|269|49"},
                         folder.Rows("select run_no, lap, serial, lap_time, rpm_sum, ave_v, ave_c from t_logdata order by rowid"))
            Assert.Equal({"1|title-1|memo|true", "2|title-2|memo|true"}, folder.Rows("select run_no, title, memo, flag from t_run_info order by rowid"))
            ' Raw 512 is about 25 degrees, and the bounds 245 to 255 take temp1 as tenths of a
            ' degree.
            Assert.InRange(CInt(folder.Rows("select temp1 from t_logdata").First()), 245, 255)

            form.ButtonClose.PerformClick()
            Assert.False(form.SerialPort1.IsOpen)
            Assert.True(form.ButtonOpen.Enabled)
            Assert.False(form.ButtonClose.Enabled)
            ' Closing the port also closes the database, which GetSeq shows by returning 0.
            Assert.Equal(0, form.GetSeq("run_no"))
            ' A DataReceived event that comes after Close, as when Close ends a blocked read.
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            ' The handler is called with Nothing as its event arguments on a closed port and must
            ' return without throwing.
            form.GetType().GetMethod("SerialPort1_DataReceived", flags).Invoke(form, {form.SerialPort1, Nothing})
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowShowsTheLastLineRunLapAndByteCount()
        ' As under a debugger on Windows: a control touched off the UI thread throws.
        Control.CheckForIllegalCrossThreadCalls = True
        Using folder As New WorkFolder(), form As Form1 = OpenedForm()
            Dim line As String = Telemetry(3, 100)
            device.Send(line)
            ' Waits on the displayed text rather than a fixed delay, because the line arrives on a
            ' background thread.
            WaitFor(Function() form.TextBoxReciveStr.Text = line)
            Assert.Equal("1", form.TextBoxRunNo.Text)
            Assert.Equal("3", form.TextBoxLapNo.Text)
            Assert.Equal(line.Length.ToString(), form.TextBoxRecivedSize.Text)
            Assert.Equal(Color.Green, form.PanelRecive.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub OtherLinesAreOnlyCountedAndBrokenLinesAreDroppedWithoutStoppingTheNext()
        Using folder As New WorkFolder(), form As Form1 = OpenedForm()
            Dim lines As String() = {"hello", "@" & vbTab & "S1", "@" & vbTab & "S1" & vbTab & "x" & vbTab & "1", Telemetry(1, 100)}
            device.Send(lines)
            WaitFor(Function() form.TextBoxReciveStr.Text = lines.Last())
            ' Every line adds its length to the count, including one that is not telemetry and
            ' ones that cannot be parsed.
            Assert.Equal(lines.Sum(Function(line) line.Length).ToString(), form.TextBoxRecivedSize.Text)
            ' Only the well-formed line is stored: too few fields or a lap that is not a number
            ' leave no row, and the next good line still starts run 1.
            Assert.Equal({"1|1|100"}, folder.Rows("select run_no, lap, lap_time from t_logdata"))
        End Using
    End Sub
End Class
