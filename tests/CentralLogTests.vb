''' <summary>
''' The central log (job A9) through the main window's own methods, over day folders made here
''' under a ChatLogPath of this test (the option is put back afterwards).
''' </summary>
<TestFixture>
Public Class CentralLogTests
    Private _root As String
    Private _savedPath As String
    Private _main As AlreNex.Main

    <SetUp>
    Public Sub MakeDayFolders()
        OpenOptions(db:=True)
        _root = Path.Combine(Path.GetTempPath(), "centrallog_" & Guid.NewGuid().ToString("N"))
        ' Made out of date order: the days must still come out in order.
        WriteDay("20240303", "09:00:00,plain,admin,Morning")
        WriteDay("20240301", "08:00:00,plain,mgr,Too early")
        WriteDay("20240302", "# written by the server", "10:00:01,plain,mgr,""Hello, mgr""", "10:00:05,mgr,plain,Hi",
                 "10:01:00,plain,admin,Report due")
        WriteDay("20240304", "08:00:00,plain,mgr,Too late")
        Directory.CreateDirectory(Path.Combine(_root, "20240302x"))
        _savedPath = ConfigOpt.GetOption("ChatLogPath", "")
        ConfigOpt.SetOption("ChatLogPath", _root)
        _main = New AlreNex.Main()
    End Sub

    <TearDown>
    Public Sub RemoveFolders()
        ConfigOpt.SetOption("ChatLogPath", _savedPath)
        _main.Dispose()
        Directory.Delete(_root, True)
    End Sub

    Private Sub WriteDay(day As String, ParamArray lines As String())
        Directory.CreateDirectory(Path.Combine(_root, day))
        File.WriteAllLines(Path.Combine(_root, day, "plain.csv"), lines)
    End Sub

    Private Function ViewLog(login As String, fromDay As Date, toDay As Date) As DataGridViewRowCollection
        Run(_main, "LoadCentralLogUsers")
        _main.cboCLUser.SelectedValue = login
        _main.dtpCLFrom.Value = fromDay
        _main.dtpCLTo.Value = toDay
        _main.ViewUserCentralLog()
        Return _main.dgvCentralLog.Rows
    End Function

    <Test>
    Public Sub DaysInTheRangeWithHeadersAndShadedConversations()
        ' The label is taken off the (never shown) window so that its own visibility can be read.
        _main.lblCLFailure.Parent = Nothing
        Dim rows = ViewLog("plain", #3/2/2024#, #3/3/2024#)
        Assert.IsFalse(_main.lblCLFailure.Visible)
        Dim cells = rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))).ToArray()
        Assert.AreEqual({"Mar 02, 2024|||", "10:00:01|plain|mgr|Hello, mgr", "10:00:05|mgr|plain|Hi", "10:01:00|plain|admin|Report due",
                         "Mar 03, 2024|||", "09:00:00|plain|admin|Morning"}, cells)
        Dim colors = rows.Cast(Of DataGridViewRow)().Select(Function(r) r.DefaultCellStyle.BackColor).ToArray()
        ' A reply stays in its conversation, another partner flips the shade, a day header is yellow
        ' and bold.
        Assert.AreEqual({Color.Yellow, Color.Empty, Color.Empty, Color.LightGray, Color.Yellow, Color.Empty}, colors)
        Assert.IsTrue(rows(4).DefaultCellStyle.Font.Bold)

        ' Nothing for this user and dates: no rows, the failure label.
        Assert.AreEqual(0, ViewLog("mgr", #3/2/2024#, #3/3/2024#).Count)
        Assert.IsTrue(_main.lblCLFailure.Visible)
    End Sub
End Class
