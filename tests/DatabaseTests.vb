''' <summary>
''' Exercises Form1's database helpers on loggerData.db inside a WorkFolder. OpenDB must come before
''' GetSeq, SetParam and GetParam can return stored values. CloseDB comes before WorkFolder.Rows
''' reads the file back. Without an open database, GetSeq returns 0 and GetParam returns an empty
''' string, even when the file is missing.
''' </summary>
Public Class DatabaseTests
    <Fact>
    Public Sub ParametersAreOverwrittenAndSequencesCountPerKey()
        Using folder As New WorkFolder(), form As New Form1()
            form.OpenDB()
            ' Each key keeps its own counter: run_no gives 1 and then 2, while other starts again
            ' at 1.
            Assert.Equal(1, form.GetSeq("run_no"))
            Assert.Equal(2, form.GetSeq("run_no"))
            Assert.Equal(1, form.GetSeq("other"))
            form.SetParam("driver", "first")
            form.SetParam("driver", "second")
            Assert.Equal("second", form.GetParam("driver"))
            Assert.Equal("", form.GetParam("missing"))
            form.CloseDB()
            ' The second SetParam replaces the row for driver, so m_param ends with that single
            ' row.
            Assert.Equal({"driver|second"}, folder.Rows("select key, value from m_param"))
        End Using
    End Sub

    <Fact>
    Public Sub AClosedDatabaseGivesZeroAndEmptyStrings()
        Using form As New Form1()
            Assert.Equal(0, form.GetSeq("run_no"))
            Assert.Equal("", form.GetParam("driver"))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingDatabaseFileOrPortIsReportedAndLeftClosed()
        Dim shown As New List(Of String)
        Using folder As New WorkFolder(withDatabase:=False), form As New Form1(), closer As New Timer()
            ' Each tick closes every open form other than the main one and records its text, so a
            ' modal message box cannot hold up the click or OpenDB.
            AddHandler closer.Tick,
                Sub()
                    ' Mono's message box keeps its text in a field of its own and draws it itself.
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(open) open IsNot form).ToList()
                        shown.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                        box.Close()
                    Next
                End Sub
            closer.Interval = 100
            closer.Start()
            form.Show()
            ' With no port selected, the open fails with a single message and both buttons stay as
            ' they were.
            form.ComboBoxComPort.SelectedIndex = -1
            form.ButtonOpen.PerformClick()
            Assert.Single(shown)
            Assert.True(form.ButtonOpen.Enabled)
            Assert.False(form.ButtonClose.Enabled)
            shown.Clear()
            form.OpenDB()
            Assert.Equal({"DBファイルが見つかりません: loggerData.db"}, shown)
            Assert.Equal(0, form.GetSeq("run_no"))
            Assert.False(IO.File.Exists("loggerData.db"))
        End Using
    End Sub
End Class
