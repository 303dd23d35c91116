' Stand-in for the serial event that Mono's SerialPort never raises: DataReceived. Compiled into
' the program only where $(OS) is not Windows_NT (see src/SmartTelemetryRecoder.vbproj). While
' SerialPort1 is open and holds unread bytes, a background thread raises DataReceived through
' SerialPort's internal OnDataReceived, off the UI thread as Windows raises it.
Partial Class Form1
    Private Sub StartDataReceivedPump(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim raise As Reflection.MethodInfo = GetType(IO.Ports.SerialPort).GetMethod("OnDataReceived", flags, Nothing,
            {GetType(IO.Ports.SerialDataReceivedEventArgs)}, Nothing)
        Dim args As Object = Activator.CreateInstance(GetType(IO.Ports.SerialDataReceivedEventArgs), flags, Nothing,
            {IO.Ports.SerialData.Chars}, Nothing)
        Dim pump As New Threading.Thread(
            Sub()
                Do Until IsDisposed
                    Try
                        If SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead > 0 Then
                            raise.Invoke(SerialPort1, {args})
                        Else
                            Threading.Thread.Sleep(20)
                        End If
                    Catch ex As Exception
                        ' The port closed between IsOpen and BytesToRead, or the window is gone.
                    End Try
                Loop
            End Sub)
        pump.IsBackground = True
        pump.Start()
    End Sub
End Class
