Imports SmartTelemetryRecoder.My

Public Class StartTests
    <Fact>
    Public Sub MainWindowShowsTheVersionInItsTitleAndTheSerialPortsInItsList()
        Using form As New Form1()
            form.Show()
            Dim version As String = Diagnostics.FileVersionInfo.GetVersionInfo(GetType(Form1).Assembly.Location).FileVersion
            ' The expected title is the name, two spaces, then the file version of the assembly
            ' that holds Form1.
            Assert.Equal("Smart Telemetry Recoder  " & version, form.Text)
            Assert.Equal(IO.Ports.SerialPort.GetPortNames(), form.ComboBoxComPort.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub ThePortIndexChosenBeforeClosingIsSelectedAtTheNextStart()
        ' With no serial ports, last is -1, so both passes check the empty selection.
        Dim last As Integer = IO.Ports.SerialPort.GetPortNames().Length - 1
        For Each chosen As Integer In {last, -1}
            Using closing As New Form1()
                closing.Show()
                closing.ComboBoxComPort.SelectedIndex = chosen
                closing.Close()
            End Using
            ' Saving and then reloading makes the next form read the index the closing form
            ' stored, not a value still held in memory.
            MySettings.Default.Save()
            MySettings.Default.Reload()
            Using nextStart As New Form1()
                Assert.Equal(chosen, nextStart.ComboBoxComPort.SelectedIndex)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ASavedIndexPastTheEndOfThePortListSelectsNothing()
        ' This is one past the last index, so no entry exists for it.
        MySettings.Default.ComPortNum = IO.Ports.SerialPort.GetPortNames().Length
        Using nextStart As New Form1()
            Assert.Equal(-1, nextStart.ComboBoxComPort.SelectedIndex)
        End Using
    End Sub
End Class
