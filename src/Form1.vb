' Receives tab-separated lap records over a serial port and stores them in a SQLite database file
' next to the program. The Open button opens the port and then the database. The DataReceived
' handler runs off the UI thread: it parses lines that begin with "@", scales the raw readings to
' integers, and writes run and lap rows. A timer copies the shared fields into text boxes. Run
' numbers come from a sequence table, and a new run starts on the first lap after opening or
' whenever the lap number drops.
Option Strict On
Imports System.Data.SQLite


Public Class Form1
    ''' <summary>
    ''' Last line read by the serial handler; the timer reads it on the UI thread.
    ''' </summary>
    Dim ReciveStr As String
    Dim ReciveStrDisp As String
    ''' <summary>
    ''' Running count of characters across all lines read; it falls back to 0 if the addition
    ''' throws.
    ''' </summary>
    Dim recivedDataSize As Integer
    Private _connection As New SQLiteConnection
    Dim Command As SQLiteCommand
    Private DataReader As SQLiteDataReader
    Private DBFileName As String = "loggerData"
    ''' <summary>
    ''' -1 means no lap has been seen since the database was opened; OpenDB resets the lap field to
    ''' -1.
    ''' </summary>
    Dim currentRunNo As Integer = -1
    Dim currentLapNum As Integer = -1
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        'add available com port to combo box
        Dim ports() As String = System.IO.Ports.SerialPort.GetPortNames()
        ComboBoxComPort.Items.AddRange(ports)

        ' The saved index is restored only when that many ports exist; for example, a saved 2 with
        ' three ports selects the third. A saved -1 clears the selection.
        If (ComboBoxComPort.Items.Count > My.Settings.ComPortNum) Then
            ComboBoxComPort.SelectedIndex = My.Settings.ComPortNum
        End If
        TimerDispUpdate.Enabled = True
        ' ReadLine ends each record at a carriage return.
        SerialPort1.NewLine = Chr(13)
        v2t.init()
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stores -1 when nothing is selected.
        My.Settings.ComPortNum = ComboBoxComPort.SelectedIndex
    End Sub

    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles ButtonOpen.Click
        If SerialPort1.IsOpen() = False Then
            ' No port named, or one that cannot be opened, is reported and leaves the buttons as
            ' they are.
            Try
                SerialPort1.PortName = ComboBoxComPort.Text
                SerialPort1.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
                Return
            End Try
            OpenDB()
            ButtonOpen.Enabled = False
            ButtonClose.Enabled = True
        End If
    End Sub

    Private Sub SerialPort1_DataReceived(sender As Object, e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ' Keeps reading while bytes remain, so one event can consume several lines.
        Do
            ' The handler runs off the UI thread, so the panel's colour is changed on the UI thread.
            BeginInvoke(Sub()
                            If PanelRecive.BackColor = Color.Green Then
                                PanelRecive.BackColor = Color.Black
                            Else
                                PanelRecive.BackColor = Color.Green
                            End If
                        End Sub)

            Try
                Dim SerialPort As System.IO.Ports.SerialPort = DirectCast(sender, System.IO.Ports.SerialPort)
                ReciveStr = SerialPort.ReadLine()
                Try
                    recivedDataSize = recivedDataSize + ReciveStr.Length()
                Catch ex As Exception
                    recivedDataSize = 0
                End Try

                ' Expected fields are "@", serial, lap, lap time, rpm sum, raw voltage, raw
                ' current and two raw temperatures. A short or non-numeric line throws and is
                ' dropped by the outer catch. Lines without "@" update only ReciveStr.
                Dim splited() As String = ReciveStr.Split(ControlChars.Tab)
                If (splited(0) = "@") Then
                    ReciveStrDisp = ReciveStr
                    Dim serialNum As String = splited(1)
                    Dim lapNum As Integer = CInt(splited(2))
                    Dim lapTime As Integer = CInt(splited(3))
                    Dim rpm_sum As Integer = CInt(splited(4))
                    ' Voltage is kept in hundredths and current and temperatures in tenths. For
                    ' example, raw voltage 1000 gives 2.688172 V, which becomes 268.8 and rounds
                    ' to 269.
                    Dim averageV As Integer = CInt(RawToV(CInt(splited(5))) * 100)
                    Dim averageC As Integer = CInt(RawToC(CInt(splited(6))) * 10)
                    Dim temp1 As Integer = CInt(v2t.raw2Temp(CInt(splited(7))) * 10)
                    Dim temp2 As Integer = CInt(v2t.raw2Temp(CInt(splited(8))) * 10)
                    ' A higher lap number appends to the current run, and the first lap after
                    ' opening also allocates a run. A lower lap number means the counter
                    ' restarted, so a new run is opened. An equal lap number is ignored as a
                    ' duplicate. Laps 1, 2, 3, 1 therefore produce two runs.
                    If (currentLapNum < lapNum) Then
                        If (currentLapNum = -1) Then
                            currentRunNo = GetSeq("run_no")
                            WriteRunInfo(currentRunNo)
                        End If

                        WriteLogD(currentRunNo, serialNum, lapNum, lapTime, rpm_sum, averageV, averageC, temp1, temp2)
                        currentLapNum = lapNum
                    ElseIf (currentLapNum > lapNum) Then
                        currentLapNum = lapNum
                        currentRunNo = GetSeq("run_no")
                        WriteRunInfo(currentRunNo)
                        WriteLogD(currentRunNo, serialNum, lapNum, lapTime, rpm_sum, averageV, averageC, temp1, temp2)
                    End If
                End If
            Catch ex As Exception
            End Try
        Loop While (SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead > 0)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and shows values last written by the serial thread.
    ''' </summary>
    Private Sub TimerDispUpdate_Tick(sender As Object, e As EventArgs) Handles TimerDispUpdate.Tick
        TextBoxReciveStr.Text = ReciveStr
        TextBoxRunNo.Text = currentRunNo.ToString()
        TextBoxLapNo.Text = currentLapNum.ToString()
        TextBoxRecivedSize.Text = recivedDataSize.ToString()
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        SerialPort1.Close()
        CloseDB()
        ButtonOpen.Enabled = True
        ButtonClose.Enabled = False
    End Sub

    ''' <summary>
    ''' New=False opens only an existing file; a missing file is only reported, and the connection
    ''' stays closed.
    ''' </summary>
    Sub OpenDB()
        Dim _connectionstring As String = _
            "Version=3;Compress=True;Pooling=True;" + _
            "Data Source=" + DBFileName + ".db;"
        If _connection.State <> ConnectionState.Open Then
            If System.IO.File.Exists(DBFileName + ".db") Then
                _connection.ConnectionString = _connectionstring + "New=False"
                _connection.Open()
            Else
                MsgBox("DBファイルが見つかりません: " + DBFileName + ".db")
            End If
        End If
        ' Forces the next "@" record to start a new run.
        currentLapNum = -1
    End Sub

    Sub CloseDB()
        ' A failed VACUUM is ignored so the connection is still closed.
        If _connection.State = ConnectionState.Open Then
            Try
                Command = _connection.CreateCommand
                Command.CommandText = "VACUUM"
                Command.ExecuteNonQuery()
                Command.Dispose()
            Catch ex As Exception

            End Try

            _connection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the database is closed, the key is absent or more than one row matches. A
    ''' null key is looked up as "".
    ''' </summary>
    Function GetParam(ByVal pKey As String) As String
        GetParam = ""

        If _connection.State = ConnectionState.Open Then
            Dim dt As DataTable = New DataTable
            Dim sql As String = "select value from m_param where key=@key"
            Dim sda As New SQLiteDataAdapter(sql, _connection)
            sda.SelectCommand.Parameters.AddWithValue("@key", If(pKey, ""))
            sda.Fill(dt)
            If dt.Rows.Count = 1 Then
                GetParam = CType(dt.Rows(0)("value"), String)
            Else
                GetParam = ""
            End If
            dt.Dispose()
        End If

    End Function

    ''' <summary>
    ''' Updates first and inserts only when no row changed. The insert reuses both parameters and
    ''' relies on the column order key, value.
    ''' </summary>
    Public Sub SetParam(ByVal pKey As String, ByVal pValue As String)
        If _connection.State = ConnectionState.Open Then
            Command = _connection.CreateCommand
            Command.CommandText = "update m_param set value = @value where key = @key"
            Command.Parameters.AddWithValue("@value", If(pValue, ""))
            Command.Parameters.AddWithValue("@key", If(pKey, ""))
            If Command.ExecuteNonQuery() = 0 Then
                Command.CommandText = "insert into m_param values(@key, @value)"
                Command.ExecuteNonQuery()
            End If
            Command.Dispose()
        End If


    End Sub

    ''' <summary>
    ''' Increments the counter and then reads it back; for example, a stored 4 becomes 5 and 5 is
    ''' returned. When no row exists the update touches nothing and the row is created with 1.
    ''' Returns 0 when the database is closed.
    ''' </summary>
    Function GetSeq(ByVal pSeqKey As String) As Integer
        GetSeq = 0
        If _connection.State = ConnectionState.Open Then
            Dim SeqNo As Integer = 0
            Command = _connection.CreateCommand
            Command.CommandText = "update sys_id_seq set value=value+1 where id_name = @key"
            Command.Parameters.AddWithValue("@key", If(pSeqKey, ""))
            Command.ExecuteNonQuery()
            Command.Dispose()

            Command = _connection.CreateCommand
            Command.CommandText = "select * from sys_id_seq where id_name = @key"
            Command.Parameters.AddWithValue("@key", If(pSeqKey, ""))
            DataReader = Command.ExecuteReader()
            DataReader.Read()
            If DataReader.HasRows Then
                SeqNo = CInt(DataReader("value"))
            Else
                Command = _connection.CreateCommand
                Command.CommandText = "insert into sys_id_seq values(@key, 1)"
                Command.Parameters.AddWithValue("@key", If(pSeqKey, ""))
                Command.ExecuteNonQuery()
                Command.Dispose()
                SeqNo = 1
            End If
            DataReader.Close()
            Command.Dispose()

            GetSeq = SeqNo
        End If

    End Function

    ''' <summary>
    ''' Values are inserted by position: run number (as text), lap, serial, lap time, rpm sum,
    ''' voltage, current, temp1, temp2. Only the serial is a string, so it alone is passed as a
    ''' parameter, and the integers are concatenated.
    ''' </summary>
    Sub WriteLogD(ByVal pRunNo As Integer, ByVal pSerialNum As String, ByVal pLap As Integer, ByVal pLapTime As Integer, _
                  ByVal pRpmSum As Integer, ByVal pAveV As Integer, ByVal pAveC As Integer, ByVal pTemp1 As Integer, ByVal pTemp2 As Integer)

        Command = _connection.CreateCommand
        Command.CommandText = "insert into t_logdata values('" + pRunNo.ToString() + "', " + _
            pLap.ToString() + ", @serial, " + pLapTime.ToString() + ", " + pRpmSum.ToString() + _
            ", " + pAveV.ToString() + ", " + pAveC.ToString() + ", " + pTemp1.ToString() + ", " + _
            pTemp2.ToString() + ")"
        Command.Parameters.AddWithValue("@serial", If(pSerialNum, ""))
        Command.ExecuteNonQuery()
        Command.Dispose()
    End Sub

    ''' <summary>
    ''' Adds a run row with the number, the local time, the title "title-N", a memo placeholder and
    ''' the flag 'true'.
    ''' </summary>
    Sub WriteRunInfo(ByVal pRunNo As Integer)
        Command = _connection.CreateCommand
        Command.CommandText = "insert into t_run_info values('" + pRunNo.ToString() + "', '" + _
            Now().ToString("yyyy-MM-dd HH:mm:ss") + "', 'title-" + pRunNo.ToString() + "', 'memo', 'true')"
        Command.ExecuteNonQuery()
        Command.Dispose()
    End Sub

    ''' <summary>
    ''' Linear scale of about 372 counts per volt.
    ''' </summary>
    Function RawToV(pRaw As Integer) As Double
        RawToV = pRaw * 0.002688172 * 1 + 0
    End Function

    Function RawToC(pRaw As Integer) As Double
        ' For example, raw 1000 gives 1000 × 0.018 × 1.607 − 24.01 ≈ 4.916. Raw 0 would give
        ' −24.01, and any negative result is clamped to −1.
        RawToC = pRaw * 0.018 * 1.607! - 24.01!
        If (RawToC < 0) Then
            RawToC = -1
        End If
    End Function

    ''' <summary>
    ''' Scans the table for the first entry whose voltage is below the input, takes its temperature
    ''' and subtracts the fraction of the gap to the next entry. For example, entries at 1.20 V (30)
    ''' and 1.10 V with an input of 1.25 V give 30 − 0.05/0.10 = 29.5. The last entry returns its
    ''' temperature without interpolation, and zero or no match returns 0.
    ''' </summary>
    Shared Function Volt2Temp(ByVal pVolt As Double) As Double
        Volt2Temp = 0
        If pVolt = 0 Then
            Return 0
        End If

        For index As Integer = 0 To v2t.v2tMap.Count - 1
            If pVolt > (v2t.v2tMap(index).volt) Then
                Volt2Temp = v2t.v2tMap(index).temp
                If (index >= v2t.v2tMap.Count - 1) Then
                    Exit For
                End If
                Dim step_ As Double = (v2t.v2tMap(index).volt - v2t.v2tMap(index + 1).volt)
                Volt2Temp = Volt2Temp - 1 * ((pVolt - v2t.v2tMap(index).volt) / step_)
                Exit For
            End If
        Next
    End Function

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PrintVerName()
    End Sub

    ''' <summary>
    ''' Appends the executable's file version to the window title.
    ''' </summary>
    Private Sub PrintVerName()
        Dim appVer As System.Diagnostics.FileVersionInfo
        Dim strVer As String

        appVer = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
            System.Reflection.Assembly.GetExecutingAssembly().Location)
        strVer = appVer.FileVersion
        Me.Text = Me.Text & "  " & strVer
    End Sub

End Class
