Imports System.Net
Imports System.Net.Sockets
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' The Plugins view (job A8): install from a zip, update steps, version rules, rejections, the folder
''' check, the update-step reader and the port check, through the main window's own methods.
''' The window is made without InitializeComponent (no display is needed), and its message boxes are
''' answered Ok in this process (Dialogs), so that no test waits on a modal dialog.
''' </summary>
<TestFixture>
Public Class PluginTests
    ''' <summary>
    ''' Bound to the list Dialogs.Shown gives when the fixture is made. Tests read the shown message
    ''' texts here and clear it between steps, so counts cover one install.
    ''' </summary>
    Private ReadOnly Messages As List(Of String) = Dialogs.Shown
    Private _root As String
    Private _main As AlreNex.Main

    <SetUp>
    Public Sub NewWindow()
        ' A fresh root per test keeps plugins, extracts and zips from one test away from the next.
        _root = Path.Combine(Path.GetTempPath(), "plugintests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(_root, "Plugins"))
        ' Set before the window exists, so the Ok answer is in place before any install shows a
        ' box.
        Dialogs.Clear(MsgBoxResult.Ok)
        ' GetUninitializedObject runs no constructor, so the fields the plugin methods read are
        ' set by reflection below. SuppressFinalize keeps the finalizer from running on this
        ' half-made object.
        _main = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(AlreNex.Main)), AlreNex.Main)
        GC.SuppressFinalize(_main)
        SetField(_main, "PluginPhysicalPath", Path.Combine(_root, "Plugins"))
        SetField(_main, "PluginExtractPath", Path.Combine(_root, "TempPlugins"))
        ' The starting port for the plugin update server. The port test shows how a busy port is
        ' moved.
        SetField(_main, "PluginUpdateServerPort", 14250)
    End Sub

    <TearDown>
    Public Sub RemoveFolders()
        ' A failed delete is ignored so that cleanup cannot mask the test's own result.
        Try
            Directory.Delete(_root, True)
        Catch ex As Exception
        End Try
    End Sub

    <Test>
    Public Sub InstallsANewPluginAndRunsItsInstallPageOnce()
        ' The zip holds Chat\Install with plugin.xml, an Install.aspx that marks ran.txt, and a
        ' Default.aspx page.
        Dim zip = MakePackage("Chat", Sub(pkg)
                                          Dim install = Path.Combine(pkg, "Install")
                                          WritePluginXml(install, "Chat", "1.0")
                                          WriteInstallAspx(install, "install 1.0")
                                          File.WriteAllText(Path.Combine(install, "Default.aspx"), "<%@ Page Language=""C#"" %>Chat home")
                                      End Sub)

        ' InstallPlugin returns True on success. The checks below read its effects from the
        ' Plugins folder.
        Assert.IsTrue(CBool(Run(_main, "InstallPlugin", zip)))

        Dim folder = PluginFolder("Chat")
        Assert.IsTrue(File.Exists(Path.Combine(folder, "Default.aspx")))
        ' ran.txt is written only when Install.aspx executes, so its single mark proves the page
        ' ran exactly once.
        Assert.AreEqual("install 1.0;", File.ReadAllText(Path.Combine(folder, "ran.txt")), "Install.aspx ran through the plugin web server")
        Assert.IsFalse(File.Exists(Path.Combine(folder, "Install.aspx")), "Install.aspx is deleted after its run")
        Assert.IsTrue(Messages.Any(Function(m) m.StartsWith("The plugin Chat installed.")), String.Join(" | ", Messages))
        Dim reader As New AlreNex.PluginXMLReader
        reader.ReadXMLAttributesfromXMLFile(Path.Combine(folder, "plugin.xml"))
        Assert.AreEqual("Chat", reader.Name)
        Assert.AreEqual("Test plugin", reader.Description)
        Assert.AreEqual("Tests", reader.Author)
        Assert.AreEqual("1.0", reader.Version)
        ' The update server is stopped and forgotten afterwards.
        Assert.IsNull(Field(_main, "PluginUpdateServer"))
        ' The port is free again, so the server was stopped as well as cleared from the field.
        Assert.IsFalse(CBool(Run(_main, "CheckPortNumberBusy", CInt(Field(_main, "PluginUpdateServerPort")))))
    End Sub

    <Test>
    Public Sub AnUpdateAppliesOnlyTheNewerStepsOldestFirst()
        InstallVersionOne()
        Messages.Clear()
        ' Folder names sort against the versions on purpose: the order is the versions'.
        Dim zip = MakePackage("Chat", Sub(pkg)
                                          Dim install = Path.Combine(pkg, "Install")
                                          WritePluginXml(install, "Chat", "2.0")
                                          WriteInstallAspx(install, "install 2.0")
                                          ' Sorted by folder name the versions are 1.3, 1.1, 1.2,
                                          ' 0.9, 1.0. The expected run of 1.1, 1.2, 1.3 shows two
                                          ' things: steps at or below the installed 1.0 are
                                          ' skipped, and the rest run in version order.
                                          For Each s In {New With {.Folder = "a", .Version = "1.3"}, New With {.Folder = "b", .Version = "1.1"},
                                                         New With {.Folder = "c", .Version = "1.2"}, New With {.Folder = "d", .Version = "0.9"},
                                                         New With {.Folder = "e", .Version = "1.0"}}
                                              Dim stepFolder = Path.Combine(pkg, "Update", s.Folder)
                                              WritePluginXml(stepFolder, "Chat", s.Version)
                                              WriteInstallAspx(stepFolder, "step " & s.Version)
                                              File.WriteAllText(Path.Combine(stepFolder, "step.txt"), s.Version)
                                          Next
                                      End Sub)

        Assert.IsTrue(CBool(Run(_main, "InstallPlugin", zip)))

        Dim folder = PluginFolder("Chat")
        ' The package's Install.aspx for 2.0 did not run when newer update steps existed. Only the
        ' three steps added marks after the original install.
        Assert.AreEqual("install 1.0;step 1.1;step 1.2;step 1.3;", File.ReadAllText(Path.Combine(folder, "ran.txt")))
        Assert.AreEqual("1.3", File.ReadAllText(Path.Combine(folder, "step.txt")), "the last step's files are on top")
        Dim reader As New AlreNex.PluginXMLReader
        reader.ReadXMLAttributesfromXMLFile(Path.Combine(folder, "plugin.xml"))
        ' The installed plugin.xml ends as the last step's (1.3), not the package's 2.0.
        Assert.AreEqual("1.3", reader.Version)
        Assert.IsFalse(File.Exists(Path.Combine(folder, "Install.aspx")))
        Assert.IsNull(Field(_main, "PluginUpdateServer"))
    End Sub

    <Test>
    Public Sub WithoutNewerStepsAnEqualPackageReinstallsAndAnOlderOneIsLeft()
        InstallVersionOne()
        ' With no Update steps and an equal version, the package installs again and its
        ' Install.aspx runs a second time.
        Assert.IsTrue(CBool(Run(_main, "InstallPlugin", ChatPackage("1.0", "again 1.0"))))
        Assert.AreEqual("install 1.0;again 1.0;", File.ReadAllText(Path.Combine(PluginFolder("Chat"), "ran.txt")))
        Assert.IsNull(Field(_main, "PluginUpdateServer"), "the reinstall's update server is stopped")

        ' The return value is not checked here. An older package must leave ran.txt and the
        ' installed version untouched.
        Run(_main, "InstallPlugin", ChatPackage("0.5", "older 0.5"))
        Assert.AreEqual("install 1.0;again 1.0;", File.ReadAllText(Path.Combine(PluginFolder("Chat"), "ran.txt")))
        Dim reader As New AlreNex.PluginXMLReader
        reader.ReadXMLAttributesfromXMLFile(Path.Combine(PluginFolder("Chat"), "plugin.xml"))
        Assert.AreEqual("1.0", reader.Version)
    End Sub

    <Test>
    Public Sub AFailedUpdateStepEndsTheInstall()
        InstallVersionOne()
        ' Step 1.1's page.txt can't replace the folder of that name in the plugin; step 1.2 must not run.
        Directory.CreateDirectory(Path.Combine(PluginFolder("Chat"), "page.txt"))
        Messages.Clear()
        Dim zip = MakePackage("Chat", Sub(pkg)
                                          WritePluginXml(Path.Combine(pkg, "Install"), "Chat", "2.0")
                                          For Each v In {"1.1", "1.2"}
                                              WritePluginXml(Path.Combine(pkg, "Update", v), "Chat", v)
                                              WriteInstallAspx(Path.Combine(pkg, "Update", v), "step " & v)
                                          Next
                                          File.WriteAllText(Path.Combine(pkg, "Update", "1.1", "page.txt"), "1.1")
                                      End Sub)

        ' The failure makes InstallPlugin return False, with exactly one message reporting it. The
        ' update server is still cleared afterwards.
        Assert.IsFalse(CBool(Run(_main, "InstallPlugin", zip)))

        StringAssert.DoesNotContain("step 1.2", File.ReadAllText(Path.Combine(PluginFolder("Chat"), "ran.txt")))
        Assert.AreEqual(1, Messages.Count, String.Join(" | ", Messages))
        StringAssert.Contains("failed", Messages(0))
        Assert.IsNull(Field(_main, "PluginUpdateServer"))
    End Sub

    <Test>
    Public Sub BadPackagesAreRejectedWithTheirMessages()
        ' Each package has one defect: no Install folder, no plugin.xml, a non-numeric version, a
        ' name that climbs out with "../", or an empty name.
        Dim noInstall = MakePackage("NoInstall", Sub(pkg) WritePluginXml(Path.Combine(pkg, "Update", "1.1"), "NoInstall", "1.1"))
        Dim noXml = MakePackage("NoXml", Sub(pkg) File.WriteAllText(Path.Combine(CreatedFolder(pkg, "Install"), "Default.aspx"), "x"))
        Dim badVersion = MakePackage("BadVersion", Sub(pkg) WritePluginXml(Path.Combine(pkg, "Install"), "BadVersion", "abc"))
        Dim outside = MakePackage("Outside", Sub(pkg) WritePluginXml(Path.Combine(pkg, "Install"), "../Outside", "1.0"))
        Dim noName = MakePackage("NoName", Sub(pkg) WritePluginXml(Path.Combine(pkg, "Install"), "", "1.0"))

        For Each c In {New With {.Zip = noInstall, .Message = "Install folder missing"},
                       New With {.Zip = noXml, .Message = "Plugin XML file missing"},
                       New With {.Zip = badVersion, .Message = "Plugin XML: Invalid Version Number"},
                       New With {.Zip = outside, .Message = "Plugin XML: Invalid Plugin Name"},
                       New With {.Zip = noName, .Message = "Plugin XML: Invalid Plugin Name"}}
            Messages.Clear()
            ' The zip path serves as the assertion message, so a failure names its case.
            Assert.IsFalse(CBool(Run(_main, "InstallPlugin", c.Zip)), c.Zip)
            Assert.AreEqual(1, Messages.Count, c.Zip)
            StringAssert.StartsWith("Not a valid Plugin File:", Messages(0))
            ' Every rejection shares one prefix and ends with "- " plus its own reason.
            StringAssert.EndsWith("- " & c.Message, Messages(0))
        Next
        ' No rejected package left a folder under Plugins or beside it.
        Assert.IsEmpty(Directory.GetDirectories(Path.Combine(_root, "Plugins")))
        Assert.IsFalse(Directory.Exists(Path.Combine(_root, "Outside")))
        ' The inner install refuses a name that leaves the plugin folder too.
        Assert.IsFalse(CBool(Run(_main, "InstallPlugin", "../Outside", Path.Combine(_root, "TempPlugins", "Outside"))))
        Assert.IsFalse(Directory.Exists(Path.Combine(_root, "Outside")))
    End Sub

    <Test>
    Public Sub IsWithinPluginFolderKeepsNamesUnderThePluginRoot()
        ' Names with spaces and subfolders stay inside the plugin root.
        For Each name In {"Chat", "Chat Room", "a/b"}
            Assert.IsTrue(CBool(Run(_main, "IsWithinPluginFolder", name)), name)
        Next
        ' Rejected: empty, "." and "..", parent escapes, a path that climbs back up ("a/../.."),
        ' an absolute path and a NUL character. "../Plugins2" must fail even though its text
        ' begins with the root folder's name.
        For Each name In {"", ".", "..", "../X", "../Plugins2", "a/../..", Path.Combine(_root, "Elsewhere"), "bad" & Chr(0) & "name"}
            Assert.IsFalse(CBool(Run(_main, "IsWithinPluginFolder", name)), name)
        Next
    End Sub

    <Test>
    Public Sub ReadUpdatePluginFolderListsStepsWithANameAndAVersion()
        ' Of seven folders, only one and deeper\two hold both a name and a valid version. Finding
        ' deeper\two shows subfolders are searched. Empty, zero, words, noname and the xml-less
        ' folder are all dropped.
        Dim update = Path.Combine(_root, "Update")
        WritePluginXml(Path.Combine(update, "one"), "Chat", "1.1")
        WritePluginXml(Path.Combine(update, "deeper", "two"), "Chat", "1.25")
        WritePluginXml(Path.Combine(update, "noversion"), "Chat", "")
        WritePluginXml(Path.Combine(update, "zero"), "Chat", "0")
        WritePluginXml(Path.Combine(update, "words"), "Chat", "abc")
        WritePluginXml(Path.Combine(update, "noname"), "", "1.4")
        CreatedFolder(update, "empty")

        ' Ordered here by version because the method's own order is not asserted.
        Dim steps = CType(Run(_main, "ReadUpdatePluginFolder", update), List(Of AlreNex.UpdatePluginFolder)).OrderBy(Function(s) s.Version).ToList()

        Assert.AreEqual(2, steps.Count)
        Assert.AreEqual(1.1D, steps(0).Version)
        Assert.AreEqual(Path.Combine(update, "one"), steps(0).PluginPath)
        Assert.AreEqual("Chat", steps(0).PluginName)
        Assert.AreEqual(1.25D, steps(1).Version)
        Assert.AreEqual(Path.Combine(update, "deeper", "two"), steps(1).PluginPath)
        ' A missing folder gives an empty list rather than an exception.
        Assert.IsEmpty(CType(Run(_main, "ReadUpdatePluginFolder", Path.Combine(_root, "missing")), List(Of AlreNex.UpdatePluginFolder)))
    End Sub

    <Test>
    Public Sub VersionsReadTheSameUnderACommaCulture()
        Dim update = Path.Combine(_root, "Update")
        WritePluginXml(Path.Combine(update, "one"), "Chat", "1.5")
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' de-DE writes decimals with a comma, yet "1.5" still reads as 1.5, so version parsing
            ' does not follow the thread culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Dim steps = CType(Run(_main, "ReadUpdatePluginFolder", update), List(Of AlreNex.UpdatePluginFolder))
            Assert.AreEqual(1.5D, steps.Single().Version)
        Finally
            ' Restored so later tests on this thread keep the original culture.
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Test>
    Public Sub PluginXmlElementsMayComeInAnyOrder()
        Dim file = Path.Combine(_root, "plugin.xml")
        ' Elements appear in another order than the reader asks for them. The spaces around " 2.1
        ' " are trimmed away on read.
        IO.File.WriteAllText(file, "<?xml version=""1.0""?>" & vbLf & "<plugin>" & vbLf & "  <default-url>Default.aspx</default-url>" & vbLf &
                             "  <version> 2.1 </version>" & vbLf & "  <author>Me</author>" & vbLf & "  <date>2024-01-02</date>" & vbLf &
                             "  <name>Chat</name>" & vbLf & "  <description>Talk</description>" & vbLf & "</plugin>")
        Dim reader As New AlreNex.PluginXMLReader
        reader.ReadXMLAttributesfromXMLFile(file)
        Assert.AreEqual("Chat", reader.Name)
        Assert.AreEqual("Talk", reader.Description)
        Assert.AreEqual("Me", reader.Author)
        Assert.AreEqual("2.1", reader.Version)
        Assert.AreEqual("2024-01-02", reader.Date)
        Assert.AreEqual("Default.aspx", reader.URL)
        ' A missing file leaves every field empty, not the last file's values.
        reader.ReadXMLAttributesfromXMLFile(Path.Combine(_root, "none.xml"))
        Assert.AreEqual("", reader.Name)
        Assert.AreEqual("", reader.Version)
    End Sub

    <Test>
    Public Sub ThePortCheckSeesAListeningPortAndTheUpdateServerMovesOffIt()
        ' Port 0 lets the system pick a free port, and the listener holds it busy for the checks.
        Dim listener As New TcpListener(IPAddress.Any, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Try
            Assert.IsTrue(CBool(Run(_main, "CheckPortNumberBusy", port)))
            SetField(_main, "PluginUpdateServerPort", port)
            ' With the stored port busy, the check moves it to a free port between 1000 and 1499.
            Run(_main, "CheckUpdateServerPortNumber")
            Dim picked = CInt(Field(_main, "PluginUpdateServerPort"))
            Assert.That(picked, [Is].InRange(1000, 1499))
            Assert.IsFalse(CBool(Run(_main, "CheckPortNumberBusy", picked)))
        Finally
            listener.Stop()
        End Try
        ' Once the listener stops, the same port reads free, so the check looks at the port each
        ' time.
        Assert.IsFalse(CBool(Run(_main, "CheckPortNumberBusy", port)))
    End Sub

    ''' <summary>Chat 1.0, installed from its package, its Install.aspx having marked "install 1.0;".</summary>
    Private Sub InstallVersionOne()
        ' Also asserts the single install mark, so tests building on this start from a known
        ' ran.txt.
        Assert.IsTrue(CBool(Run(_main, "InstallPlugin", ChatPackage("1.0", "install 1.0"))))
        Assert.AreEqual("install 1.0;", File.ReadAllText(Path.Combine(PluginFolder("Chat"), "ran.txt")))
    End Sub

    ''' <summary>A Chat package of this version with only its Install folder, its Install.aspx marking mark.</summary>
    Private Function ChatPackage(version As String, mark As String) As String
        Return MakePackage("Chat", Sub(pkg)
                                       WritePluginXml(Path.Combine(pkg, "Install"), "Chat", version)
                                       WriteInstallAspx(Path.Combine(pkg, "Install"), mark)
                                   End Sub)
    End Function

    ''' <summary>A package zip named NAME.zip holding NAME\... as filled in by fill.</summary>
    Private Function MakePackage(name As String, fill As Action(Of String)) As String
        ' source holds NAME as its only child, so each zip entry starts with NAME\.
        Dim source = Path.Combine(_root, "src_" & Guid.NewGuid().ToString("N"))
        fill(CreatedFolder(source, name))
        ' Each zip gets its own folder, so two packages with one name in a test do not collide.
        Dim zip = Path.Combine(CreatedFolder(_root, "zips_" & Guid.NewGuid().ToString("N")), name & ".zip")
        Call New FastZip().CreateZip(zip, source, True, "")
        Return zip
    End Function

    Private Shared Function CreatedFolder(parent As String, name As String) As String
        Dim folder = Path.Combine(parent, name)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A plugin.xml with its elements in another order than the reader asks for them.</summary>
    Private Shared Sub WritePluginXml(folder As String, name As String, version As String)
        Directory.CreateDirectory(folder)
        ' Version comes before name here. date and default-url are left out, so the reader must
        ' cope with their absence.
        File.WriteAllText(Path.Combine(folder, "plugin.xml"), "<?xml version=""1.0""?>" & vbLf & "<plugin>" & vbLf &
                          "  <version>" & version & "</version>" & vbLf & "  <name>" & name & "</name>" & vbLf &
                          "  <author>Tests</author>" & vbLf & "  <description>Test plugin</description>" & vbLf & "</plugin>")
    End Sub

    ''' <summary>An Install.aspx that appends "MARK;" to ran.txt beside it.</summary>
    Private Shared Sub WriteInstallAspx(folder As String, mark As String)
        ' mark is spliced unescaped into a C# string literal, so it must contain no quote or
        ' backslash. Each run appends "mark;", so repeated runs build up in ran.txt.
        File.WriteAllText(Path.Combine(folder, "Install.aspx"),
                          "<%@ Page Language=""C#"" %><% System.IO.File.AppendAllText(Server.MapPath(""ran.txt""), """ & mark & ";""); %>done")
    End Sub

    Private Function PluginFolder(name As String) As String
        Return Path.Combine(_root, "Plugins", name)
    End Function
End Class
