Imports Microsoft.Win32

''' <summary>
''' The manager's start and window chrome (jobs A1, A2, A12): the main window loaded through Main_Load
''' behind the 30-day trial, the view buttons, column sorting and the trial check's outcomes. The
''' window is shown on the display tests/run.sh provides; message boxes and dialogs are answered in
''' this process (Dialogs), so no test waits on a modal one. The trial stamps are put back after each test.
''' </summary>
<TestFixture>
Public Class StartTests
    Private _main As AlreNex.Main
    Private _stamps As String()
    Private _companyName As String

    <SetUp>
    Public Sub NewWindow()
        OpenOptions()
        AlreNex.modCommon.gLS = New OMLSDB.LSDb(OMLSDB.Config.GetSqlCePath())
        _stamps = TrialStamps.Save()
        _companyName = ConfigOpt.GetOption("CompanyName", "")
        ConfigOpt.SetOption("CompanyName", "")
        Dialogs.Clear()
        _main = New AlreNex.Main()
    End Sub

    <TearDown>
    Public Sub CloseWindow()
        Dim timer = CType(Field(_main, "_refreshTimer"), Timers.Timer)
        If timer IsNot Nothing Then timer.Dispose()
        If _main.Visible Then _main.Close()
        _main.Dispose()
        ConfigOpt.SetOption("CompanyName", _companyName)
        TrialStamps.Restore(_stamps)
    End Sub

    <Test>
    Public Sub FirstRunOpensTheSettingsViewBehindTheTrial()
        TrialStamps.Restore({Nothing, Nothing})

        _main.Show()

        StringAssert.IsMatch("^Trial Version, (29|30) Days Remaining\.$", _main.ToolStripLSProStatus.Text)
        Assert.AreEqual(-1L, Field(_main, "MaxUsers"), "no user limit in the trial")
        Assert.AreEqual("LS", _main.lstView.Tag)
        Assert.IsTrue(_main.pnlLS.Visible)
        Assert.IsFalse(_main.tsbRun.Visible)
        Assert.IsNotNull(TrialStamps.Save()(0), "the install stamp is written on first run")
        CollectionAssert.IsEmpty(Dialogs.Shown)
    End Sub

    ''' <summary>
    ''' The settings view stores the company name encrypted under "OM"; with it the start opens the
    ''' services view. ServiceController has no status on Linux: the row reads as not installed, and
    ''' start and stop go through Service, which fails here as the handlers expect.
    ''' </summary>
    <Test>
    Public Sub SavedCompanyNameOpensTheServicesView()
        ConfigOpt.SetOption("CompanyName", modSettingEnc.EncryptStr("Example Ltd", "OM"))

        _main.Show()

        Assert.AreEqual("SERVICE", _main.lstView.Tag)
        Assert.IsTrue(_main.lstView.Visible)
        Dim row = _main.lstView.Items.Cast(Of ListViewItem)().Single()
        Assert.AreEqual("VeldaLor Server Pro", row.Text)
        Assert.AreEqual("", row.SubItems(1).Text)
        Assert.AreEqual("SERVICE_S", row.ImageKey)
        Assert.IsTrue(_main.tsbRun.Enabled)
        Assert.IsFalse(_main.tsbStop.Enabled)

        Run(_main, "tsbStop_Click", Nothing, Nothing)
        CollectionAssert.IsEmpty(Dialogs.Shown, "stopping a service that isn't there shows nothing")
        Run(_main, "tsbRun_Click", Nothing, Nothing)
        Assert.AreEqual(1, Dialogs.Shown.Count, "the failed start is reported")
        Assert.AreEqual("", row.SubItems(1).Text)
        Assert.IsTrue(_main.tsbRun.Enabled)
        ' Properties follows the selection back.
        row.Selected = False
        Assert.IsFalse(_main.mnuServiceProperties.Enabled)
        row.Selected = True
        Assert.IsTrue(_main.mnuServiceProperties.Enabled)
    End Sub

    <Test>
    Public Sub EachViewButtonShowsItsViewAndSetsTheTag()
        Dim pluginFolder = Path.Combine(Path.GetTempPath(), "starttests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(pluginFolder)
        Try
            _main.Show()
            SetField(_main, "PluginPhysicalPath", pluginFolder)
            Dim handlers = {"btnServices_Click", "btnLinkServer_Click", "btnGroups_Click", "btnUsers_Click", "btnPlugin_Click", "btnClusterLinkServer_Click"}
            Dim shows As Control() = {_main.lstView, _main.pnlLS, _main.lstView, _main.lstView, _main.pnlPlugin, _main.pnlClusterLinkserver}
            Dim tags = {"SERVICE", "LS", "GROUP", "USER", "PLUGIN", "CLUSTERLINKSERVER"}
            Dim views As Control() = {_main.lstView, _main.pnlLS, _main.pnlPlugin, _main.pnlClusterLinkserver, _main.pnlCentralLog}

            For i = 0 To handlers.Length - 1
                Run(_main, handlers(i), Nothing, Nothing)
                Assert.AreEqual(tags(i), _main.lstView.Tag, handlers(i))
                CollectionAssert.AreEqual({shows(i)}, views.Where(Function(v) v.Visible).ToArray(), handlers(i))
            Next
            CollectionAssert.IsEmpty(Dialogs.Shown)
        Finally
            Directory.Delete(pluginFolder, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mono finds no program for the web link's address or the help file: both go to the desktop's
    ''' opener, here a stand-in xdg-open put first on PATH that writes down what it is handed.
    ''' </summary>
    <Test>
    Public Sub WebLinkAndHelpContentsGoToTheDesktopsOpener()
        Dim bin = Path.Combine(Path.GetTempPath(), NewName("opener"))
        Dim opened = Path.Combine(bin, "opened.txt")
        Directory.CreateDirectory(bin)
        File.WriteAllText(Path.Combine(bin, "xdg-open"), $"#!/bin/sh{vbLf}echo ""$1"" >> '{opened}'{vbLf}")
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim chm = Path.Combine(AlreNex.modCommon.GetCurDir(), "VeldaLorServerPro.chm")
        File.WriteAllText(chm, "")
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & searchPath)
        Try
            Run(_main, "LinkLabel1_LinkClicked", Nothing, Nothing)
            Run(_main, "ContentsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            For i = 1 To 100
                If File.Exists(opened) AndAlso File.ReadAllLines(opened).Length = 2 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            CollectionAssert.AreEquivalent({"http://www.vendor.example/corporate-messenger.aspx", chm}, File.ReadAllLines(opened))
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
            File.Delete(chm)
            Directory.Delete(bin, True)
        End Try
    End Sub

    ''' <summary>
    ''' The header prefix records the order: "> " ascending, "< " descending, taken off when another
    ''' column is sorted. Numbers sort as numbers, dates as dates, the rest as text.
    ''' </summary>
    <Test>
    Public Sub SortingMarksTheColumnAndComparesByKind()
        Dim list As New ListView With {.View = View.Details}
        list.Columns.Add("Number") : list.Columns.Add("Date") : list.Columns.Add("Name")
        list.Items.Add(New ListViewItem({"10", "2021-01-09 10:00", "b"}))
        list.Items.Add(New ListViewItem({"9", "2021-01-09 9:00", "C"}))
        list.Items.Add(New ListViewItem({"100", "2020-12-31 23:00", "a"}))
        Dim handle = list.Handle
        Dim column = Function(c As Integer) list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(c).Text).ToArray()

        Click(list, 0)
        Assert.AreEqual("> Number", list.Columns(0).Text)
        CollectionAssert.AreEqual({"9", "10", "100"}, column(0))
        Click(list, 0)
        Assert.AreEqual("< Number", list.Columns(0).Text)
        CollectionAssert.AreEqual({"100", "10", "9"}, column(0))
        Click(list, 1)
        CollectionAssert.AreEqual({"Number", "> Date", "Name"}, list.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text).ToArray())
        CollectionAssert.AreEqual({"2020-12-31 23:00", "2021-01-09 9:00", "2021-01-09 10:00"}, column(1))
        Click(list, 2)
        Click(list, 2)
        CollectionAssert.AreEqual({"C", "b", "a"}, column(2))
    End Sub

    ''' <summary>
    ''' Stamps as CheckVersionLicense writes them (Encode): passing runs state the days left; the
    ''' rest, tampered stamps included, read as expired.
    ''' </summary>
    <Test>
    Public Sub TrialCheckOutcomes()
        Dim stamp = Function(d As Date) CStr(Run(_main, "Encode", d))

        TrialStamps.Restore({Nothing, Nothing})
        Assert.IsTrue(Check(), "first run")
        StringAssert.IsMatch("^Trial Version, (29|30) Days Remaining\.$", _main.ToolStripLSProStatus.Text)

        TrialStamps.Restore({stamp(Now.AddDays(-10)), stamp(Now.AddHours(-1))})
        Assert.IsTrue(Check(), "day 10")
        StringAssert.IsMatch("^Trial Version, (19|20) Days Remaining\.$", _main.ToolStripLSProStatus.Text)
        Assert.AreEqual(-1L, Field(_main, "MaxUsers"))

        For Each stamps In {New String() {stamp(Now.AddDays(-31)), stamp(Now.AddHours(-1))},
                            New String() {stamp(Now.AddDays(-2)), stamp(Now.AddHours(2))},
                            New String() {stamp(Now.AddDays(-2)), stamp(Now.AddDays(-3))},
                            New String() {stamp(Now.AddDays(-2)), Nothing},
                            New String() {"abc", stamp(Now.AddHours(-1))}}
            TrialStamps.Restore(stamps)
            Assert.IsFalse(Check(), String.Join(" / ", stamps))
            Assert.AreEqual("LinkServerPro Expired!", _main.ToolStripLSProStatus.Text, String.Join(" / ", stamps))
        Next
    End Sub

    Private Function Check() As Boolean
        Return CBool(Run(_main, "CheckVersionLicense", True))
    End Function

    Private Sub Click(ByVal list As ListView, ByVal column As Integer)
        Run(_main, "SortingListView", list, New ColumnClickEventArgs(column))
    End Sub
End Class

''' <summary>The trial's registry stamps (install time ZCS, last run DUB); Nothing means absent.</summary>
Friend Module TrialStamps
    Private ReadOnly Keys As String(,) = {{"Software\Microsoft\Rczse", "ZCS"}, {"Software\Microsoft\MEBUD", "DUB"}}

    Function Save() As String()
        Dim values(1) As String
        For i = 0 To 1
            Using key = Registry.LocalMachine.OpenSubKey(Keys(i, 0))
                If key IsNot Nothing Then values(i) = CStr(key.GetValue(Keys(i, 1)))
            End Using
        Next
        Return values
    End Function

    Sub Restore(ByVal values As String())
        For i = 0 To 1
            If values(i) Is Nothing Then
                Registry.LocalMachine.DeleteSubKeyTree(Keys(i, 0), False)
            Else
                Using key = Registry.LocalMachine.CreateSubKey(Keys(i, 0))
                    key.SetValue(Keys(i, 1), values(i))
                End Using
            End If
        Next
    End Sub
End Module
