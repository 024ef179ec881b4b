' Lists the installed plugins and installs new ones from zip packages, and shows a user's central
' chat log. LoadPlugin builds the plugin list from the subfolders of PluginPhysicalPath, using
' each folder's plugin.xml and logo.bmp. An install runs in this order: the package is extracted
' under PluginExtractPath and checked, then copied into a new plugin folder or brought forward
' through newer Update steps. After each copy, the plugin's Install.aspx is requested through a
' Server started on demand, then deleted, and the server is shut down when the install ends. The
' central log reads one CSV per day folder for the chosen user within a date range into a grid.
Imports System.IO
Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Text


Imports OM.WSHosting
Imports ICSharpCode.SharpZipLib

Imports ICSharpCode.SharpZipLib.Zip
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Data
Imports System.Data.OleDb
Imports BELREDOR.OMLSDB
Imports System.Xml

Partial Public Class Main
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Supplies the "PLUGIN" image that LoadPlugin puts at index 0 of its image list, the icon for
    ''' every plugin folder without a logo.
    ''' </summary>
    Friend WithEvents ListViewSmallImageList As System.Windows.Forms.ImageList


#Region "Plugin"

    ''' <summary>
    ''' Nothing between installs. ExecuteInstallAspx creates it for the first Install.aspx of an
    ''' install, later steps of the same install reuse it, and StopUpdateServer clears it.
    ''' </summary>
    Private PluginUpdateServer As Server

    ''' <summary>
    ''' Rebuilds lstvPlugin from scratch (columns, items and image list). Install and delete both
    ''' call it to refresh the list.
    ''' </summary>
    Private Sub LoadPlugin()

        ' A missing plugin folder returns before anything is cleared, so the list keeps whatever
        ' it showed before.
        If Not Directory.Exists(PluginPhysicalPath) Then
            Exit Sub
        End If

        Dim dirinfo As New DirectoryInfo(PluginPhysicalPath)
        Dim lstDir() As DirectoryInfo = dirinfo.GetDirectories()

        Dim lvitem As ListViewItem
        Dim pluginXMLPath As String
        Dim pluginXML As PluginXMLReader = New PluginXMLReader
        Dim pluginsIL As New ImageList
        Dim bmp() As Image


        Dim pluginName As String = String.Empty
        Dim pluginDescp As String = String.Empty
        Dim pluginVersion As String = String.Empty
        Dim pluginAuthor As String = String.Empty

        Dim i, imageIndex As Integer
        Dim logoPath As String
        i = 0
        imageIndex = 0
        Try
            Cursor.Current = Cursors.WaitCursor

            ' The rebuilt list has no selection, so Open and Delete stay off until
            ' ItemSelectionChanged turns them on again.
            mnuPluginOpen.Enabled = False
            mnuPluginDelete.Enabled = False
            ResetTBButtons()
            lstView.Tag = "PLUGIN"

            lstvPlugin.Items.Clear()
            lstvPlugin.Columns.Clear()
            lstvPlugin.Sorting = SortOrder.None
            lstvPlugin.LargeImageList = Nothing
            lstvPlugin.SmallImageList = Nothing
            lstvPlugin.ContextMenuStrip = cmsPlugin
            lstvPlugin.Columns.Add("Name", 155, HorizontalAlignment.Left)
            lstvPlugin.Columns.Add("Description", 200, HorizontalAlignment.Left)
            lstvPlugin.Columns.Add("Version", 100, HorizontalAlignment.Center)
            lstvPlugin.Columns.Add("Author", 150, HorizontalAlignment.Left)

            ' Index 0 is the default icon, and each logo found takes the next index in folder
            ' order. For example, folders A (logo), B (none) and C (logo) give A index 1, B index
            ' 0 and C index 2.
            pluginsIL.Images.Add(imageIndex, ListViewSmallImageList.Images("PLUGIN"))

            For i = 0 To lstDir.Length - 1
                Select Case lstDir(i).Name.ToLower
                    ' Version-control and bin folders under the plugin root are not plugins and
                    ' get no row.
                    Case "_svn", ".svn", "bin"
                    Case Else
                        pluginXMLPath = Path.Combine(lstDir(i).FullName, "plugin.xml")
                        ' The fields are reset for each folder. A folder without plugin.xml shows
                        ' its folder name and empty description, version and author.
                        pluginName = lstDir(i).Name
                        pluginDescp = String.Empty
                        pluginVersion = String.Empty
                        pluginAuthor = String.Empty
                        If File.Exists(pluginXMLPath) = True Then
                            pluginXML.ReadXMLAttributesfromXMLFile(pluginXMLPath)
                            pluginName = pluginXML.Name
                            pluginDescp = pluginXML.Description
                            pluginVersion = pluginXML.Version
                            pluginAuthor = pluginXML.Author
                        End If
                        logoPath = Path.Combine(lstDir(i).FullName, "logo.bmp")
                        If File.Exists(logoPath) = True Then
                            imageIndex = imageIndex + 1
                            ' bmp grows by one for each logo, so bmp(k) holds the image shown at
                            ' index k+1. It stays Nothing when no folder has a logo.
                            ReDim Preserve bmp(imageIndex - 1)
                            bmp(imageIndex - 1) = Image.FromFile(logoPath)
                            ' The list gets a copy: the loaded image is disposed below, and an image
                            ' list may read its images only when they are first drawn.
                            pluginsIL.Images.Add(imageIndex, New Bitmap(bmp(imageIndex - 1)))
                            lvitem = lstvPlugin.Items.Add(pluginName, imageIndex)
                        Else
                            lvitem = lstvPlugin.Items.Add(pluginName, 0)
                        End If

                        ' Tag keeps the folder name rather than the display name from plugin.xml,
                        ' because Delete builds the folder path from it and Open builds the URL
                        ' from it.
                        lvitem.Tag = lstDir(i).Name
                        lvitem.SubItems.Add(pluginDescp)
                        lvitem.SubItems.Add(pluginVersion)
                        lvitem.SubItems.Add(pluginAuthor)
                End Select
            Next
            ' The image list is attached only after every item is added. An exception earlier in
            ' the loop leaves the list with items but no icons.
            lstvPlugin.SmallImageList = pluginsIL
            ' The loaded logos are disposed once the image list holds its own copies, which also
            ' releases the file handles that Image.FromFile keeps open on each logo.bmp.
            If Not bmp Is Nothing Then
                For i = bmp.Count - 1 To 0 Step -1
                    bmp(i).Dispose()
                    bmp(i) = Nothing
                Next
                bmp = Nothing
            End If
            dispCount()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Only fills the path box. Nothing is read or checked until Install is clicked.
    ''' </summary>
    Private Sub btnPluginBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPluginBrowse.Click
        Dim dlg As OpenFileDialog = New OpenFileDialog()
        dlg.Filter = "Zip files(*.zip)|*.zip"

        If dlg.ShowDialog() = DialogResult.OK Then
            txtPluginPath.Text = dlg.FileName
        End If

        dlg = Nothing
    End Sub

    Private Sub btnInstallPlugin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstallPlugin.Click
        Dim filePath As String = txtPluginPath.Text
        Try
            ' The Finally block below also runs on this early Exit Sub.
            If String.IsNullOrEmpty(filePath) Then
                MsgBox("File is required!")
                txtPluginPath.Focus()
                Exit Sub
            End If

            btnInstallPlugin.Enabled = False
            Cursor.Current = Cursors.WaitCursor

            ' The list is rebuilt only when the install reports success.
            If InstallPlugin(filePath) Then
                LoadPlugin()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            ' The path box is cleared in every outcome, so a failed package must be browsed again.
            txtPluginPath.Text = ""
        End Try
    End Sub
    ''' <summary>
    ''' Installs from a zip file path. Each early Exit Function returns the default False, as does
    ''' the Catch, so True comes only from the two-argument overload.
    ''' </summary>
    Private Function InstallPlugin(ByVal filePath As String) As Boolean
        Try
            Dim isValidPackage As Boolean
            ' Any earlier extraction is removed so files from another package can't mix in. If the
            ' delete fails, that is ignored and the extraction overwrites whatever is left.
            Try
                If Directory.Exists(PluginExtractPath) Then
                    Directory.Delete(PluginExtractPath, True)
                End If
            Catch ex As Exception

            End Try
            If Not Directory.Exists(PluginExtractPath) Then Directory.CreateDirectory(PluginExtractPath)
            Dim unzip As FastZip = New FastZip
            Dim filename As String = Path.GetFileNameWithoutExtension(filePath)
            ' The zip must hold a top folder named like the zip file itself. For example, Foo.zip
            ' must extract to PluginExtractPath\Foo\Install\plugin.xml, with an optional
            ' PluginExtractPath\Foo\Update beside Install.
            Dim pluginExtractedPath As String = Path.Combine(PluginExtractPath, filename)
            Dim pluginInstallExtractedPath As String = Path.Combine(pluginExtractedPath, "Install")
            Dim pluginXML As String = Path.Combine(pluginInstallExtractedPath, "plugin.xml")
            Dim xmlReader As New PluginXMLReader
            Dim pluginName As String = String.Empty
            ' If the zip file does not exist, isValidPackage stays False and the function returns
            ' False with no message.
            If File.Exists(filePath) Then
                ' Entries are extracted with overwrite always, no confirmation callback, empty
                ' file and folder filters, and the archive's timestamps restored.
                unzip.ExtractZip(filePath, PluginExtractPath, FastZip.Overwrite.Always, Nothing, String.Empty, String.Empty, True)
                If Not Directory.Exists(pluginInstallExtractedPath) Then
                    PluginErrorMessage("Install folder missing")
                    Exit Function
                End If
                If Not File.Exists(pluginXML) Then
                    PluginErrorMessage("Plugin XML file missing")
                    Exit Function
                End If
                isValidPackage = True
            End If
            If isValidPackage Then
                If File.Exists(pluginXML) Then
                    xmlReader.ReadXMLAttributesfromXMLFile(pluginXML)
                    pluginName = xmlReader.Name
                    ' Val reads the leading number with "." as the decimal mark. "1.2" passes,
                    ' while an empty, "0" or non-numeric version reads as 0 and is rejected.
                    If Val(xmlReader.Version) <= 0 Then
                        PluginErrorMessage("Plugin XML: Invalid Version Number")
                        Exit Function
                    End If
                End If
                ' The plugin name from plugin.xml becomes the folder name under
                ' PluginPhysicalPath, so it must be set and must resolve inside that folder.
                If String.IsNullOrEmpty(pluginName) OrElse Not IsWithinPluginFolder(pluginName) Then
                    PluginErrorMessage("Plugin XML: Invalid Plugin Name")
                    Exit Function
                End If
                ' The extracted package folder is passed, not its Install folder, because the
                ' overload needs both Install and Update.
                Dim isInstalled As Boolean = InstallPlugin(pluginName, pluginExtractedPath)
                If isInstalled = True Then
                    MsgBox(String.Format("The plugin {0} installed. {1}{2}", pluginName, vbNewLine, _
                    RestartLinkServerMsg), MsgBoxStyle.OkOnly)
                End If
                ' Returns False when the overload declines, for example when a newer version is
                ' already installed.
                Return isInstalled
            End If
        Catch ex As Exception
            ' A corrupt package or a failed copy or update step ends the install with its message;
            ' an update server that a step started is stopped.
            MsgBox(ex.Message)
            StopUpdateServer()
        End Try
    End Function
    ''' <summary>
    ''' Tells whether PluginPhysicalPath combined with pluginName resolves to a folder strictly
    ''' below the plugin root; both paths are made absolute first. With a base of C:\P (made
    ''' "C:\P\"), "X" gives "C:\P\X" and is True. "..\Q" gives "C:\Q" and is False. "." gives
    ''' "C:\P", which does not start with "C:\P\", so it is False. A rooted name replaces the base
    ''' in Path.Combine and fails the same way.
    ''' </summary>
    Private Function IsWithinPluginFolder(ByVal pluginName As String) As Boolean
        Try
            Dim basePath As String = Me.PluginPhysicalPath
            ' An empty plugin root is resolved against the current directory.
            If String.IsNullOrEmpty(basePath) Then basePath = "."
            ' The trailing separator stops a sibling such as "C:\P2" from matching the base
            ' "C:\P".
            Dim baseFull As String = Path.GetFullPath(basePath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim folderFull As String = Path.GetFullPath(Path.Combine(basePath, pluginName)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Return folderFull.Length >= baseFull.Length AndAlso folderFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' A name that Path rejects, for example one with invalid characters, counts as
            ' outside.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shows the reason a package was rejected, under a fixed heading.
    ''' </summary>
    Private Sub PluginErrorMessage(ByVal message As String)
        MsgBox(String.Format("Not a valid Plugin File: {0}        - {1}", vbNewLine, message), MsgBoxStyle.Information, "VeldaLor Server Promanager")
    End Sub
    ''' <summary>
    ''' Copies an extracted package into the plugin folder. A new plugin gets its Install folder. An
    ''' existing one gets each newer Update step in version order, or failing that a reinstall when
    ''' the package is not older. Every copy is followed by ExecuteInstallAspx.
    ''' </summary>
    Private Function InstallPlugin(ByVal pluginName As String, ByVal sourcePath As String) As Boolean
        Dim pluginFolder As String = Path.Combine(Me.PluginPhysicalPath, pluginName)
        Dim pluginXML As String = Path.Combine(pluginFolder, "plugin.xml")
        Dim xmlReader As New PluginXMLReader
        Dim installPath As String = Path.Combine(sourcePath, "Install")
        Dim updatePath As String = Path.Combine(sourcePath, "Update")
        Dim installPluginXML As String = Path.Combine(installPath, "plugin.xml")
        Dim updateCount As Integer = 0
        ' The folder rule is checked again here, so this overload keeps it whoever calls it.
        If Not IsWithinPluginFolder(pluginName) Then
            Return False
        End If
        ' A free port is chosen before any Install.aspx runs, because the update server is started
        ' on PluginUpdateServerPort.
        CheckUpdateServerPortNumber()
        ' A new plugin gets the Install folder copied, and its Install.aspx run.
        If Directory.Exists(pluginFolder) = False Then
            Directory.CreateDirectory(pluginFolder)
            ' Overwrite is on, so files already in the new folder are replaced.
            My.Computer.FileSystem.CopyDirectory(installPath, pluginFolder, True)
            ExecuteInstallAspx(pluginName, pluginFolder)
        Else
            Dim existingVersion, installVersion As Decimal
            installVersion = 0
            existingVersion = 0
            ' The installed plugin.xml gives the current version. A missing or unparsable version
            ' leaves existingVersion at 0.
            xmlReader.ReadXMLAttributesfromXMLFile(pluginXML)
            Decimal.TryParse(xmlReader.Version, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, existingVersion)
            If Directory.Exists(updatePath) Then
                Decimal.TryParse(xmlReader.Version, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, existingVersion)
                ' When the installed version reads as 0, no update step applies and the reinstall
                ' comparison below decides.
                If existingVersion > 0 Then
                    Dim versionList As List(Of UpdatePluginFolder) = ReadUpdatePluginFolder(updatePath)
                    If versionList.Count > 0 Then
                        ' Only steps newer than the installed version run, in ascending order so
                        ' each builds on the one before. For example, with 1.0 installed and steps
                        ' 0.9, 1.5 and 1.2, the steps 1.2 and then 1.5 run.
                        Dim orderedList As List(Of UpdatePluginFolder) = (From p As UpdatePluginFolder In versionList Where p.Version > existingVersion Order By p.Version).ToList
                        For Each p As UpdatePluginFolder In orderedList
                            updateCount = updateCount + 1
                            ' A failing step throws out of the loop and, through the Catch of the
                            ' zip-path overload, stops the update server.
                            UpdatePlugin(pluginName, p.PluginPath, pluginFolder)
                        Next
                    End If

                End If

            End If
            ' Reached when no update step ran: there is no Update folder, no step is newer, or the
            ' installed version is 0. An equal or newer package reinstalls and runs Install.aspx
            ' again. For example, with 2.0 installed, package 2.0 reinstalls and package 1.5 is
            ' refused.
            If updateCount <= 0 Then
                xmlReader.ReadXMLAttributesfromXMLFile(installPluginXML)
                Decimal.TryParse(xmlReader.Version, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, installVersion)
                ' The installed plugin.xml is read again because the reader now holds the
                ' package's values.
                xmlReader.ReadXMLAttributesfromXMLFile(pluginXML)
                Decimal.TryParse(xmlReader.Version, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, existingVersion)
                If installVersion >= existingVersion Then
                    My.Computer.FileSystem.CopyDirectory(installPath, pluginFolder, True)
                    ExecuteInstallAspx(pluginName, pluginFolder)
                    updateCount = updateCount + 1
                Else
                    ' An older package installs nothing (no update server was started on this path).
                    MsgBox(String.Format("The plugin {0} is installed in a newer version.", pluginName), MsgBoxStyle.Information, "VeldaLor Server Promanager")
                    Return False
                End If
            End If
        End If
        ' Reached on both the new-plugin and the existing-plugin paths once every copy has run.
        StopUpdateServer()
        Return True
    End Function
    ''' <summary>
    ''' The update server is stopped once every Install.aspx has run, and forgotten, so the next
    ''' install starts a new one on the port picked then.
    ''' </summary>
    Private Sub StopUpdateServer()
        If Not PluginUpdateServer Is Nothing Then
            PluginUpdateServer.ShutDown()
            PluginUpdateServer = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Applies one update step. When either folder is missing the step is skipped and not counted
    ''' as a failure.
    ''' </summary>
    Private Sub UpdatePlugin(ByVal pluginName As String, ByVal sourcePath As String, ByVal destinationPath As String)
        Try
            If Directory.Exists(sourcePath) And Directory.Exists(destinationPath) Then
                My.Computer.FileSystem.CopyDirectory(sourcePath, destinationPath, True)
                ' The step's Install.aspx, if it has one, is copied into the plugin folder and run
                ' there.
                ExecuteInstallAspx(pluginName, destinationPath)
            End If
        Catch ex As Exception
            ' A failed step stops the install, so no later step builds on it.
            Throw New IOException(String.Format("Update {0} failed: {1}", sourcePath, ex.Message), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Requests pluginPath\Install.aspx over HTTP, then deletes the file. The URL path
    ''' /pluginName/Install.aspx maps through the server's "/" root onto
    ''' PluginPhysicalPath\pluginName\Install.aspx.
    ''' </summary>
    Private Sub ExecuteInstallAspx(ByVal pluginName As String, ByVal pluginPath As String)
        Dim pluginInstallPath As String = Path.Combine(pluginPath, "Install.aspx")
        ' The host is the first address listed for the machine's own host name, paired with the
        ' update port.
        Dim hostAddress As String = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName()).AddressList.GetValue(0).ToString()
        Dim host As String = String.Format("{0}:{1}", hostAddress, PluginUpdateServerPort)
        Try
            If File.Exists(pluginInstallPath) = True Then

                Dim url As String = String.Format("http://{0}/{1}/{2}", host, pluginName, "Install.aspx")

                ' The server is started only when a plugin actually has an Install.aspx, and it
                ' stays up for later steps of the same install.
                If PluginUpdateServer Is Nothing Then

                    PluginUpdateServer = New Server(PluginUpdateServerPort, "/", PluginPhysicalPath, System.Net.IPAddress.Any, String.Empty, 0, False, False)
                    PluginUpdateServer.Start()

                End If
                ' The request completes before the Finally deletes the file.
                CallInstallAspx(url)

            End If
        Catch ex As Exception

        Finally
            ' Install.aspx is deleted whether or not the request succeeded, and errors from the
            ' delete are ignored. Each later copy that brings a new Install.aspx gets it run in
            ' turn.
            Try
                If File.Exists(pluginInstallPath) Then
                    File.Delete(pluginInstallPath)
                End If

            Catch ex As Exception

            End Try

        End Try
    End Sub
    ''' <summary>
    ''' Keeps the current port when it is free. Otherwise it picks a random port from 1000 to 1499
    ''' (the upper bound of Next is exclusive) and checks again, recursing until a free one is
    ''' found.
    ''' </summary>
    Private Sub CheckUpdateServerPortNumber()
        If CheckPortNumberBusy(PluginUpdateServerPort) = True Then
            PluginUpdateServerPort = New Random().Next(1000, 1500)
            CheckUpdateServerPortNumber()
        End If
    End Sub

    ''' <summary>
    ''' Sends a GET to url and waits for it to finish. Any failure is swallowed, so an Install.aspx
    ''' that fails or cannot be reached does not stop the install.
    ''' </summary>
    Private Sub CallInstallAspx(ByVal url As String)
        Try
            Dim hws As HttpWebResponse = Nothing

            Try
                Dim hwr As HttpWebRequest = WebRequest.Create(url)
                ' GetResponse throws on error statuses, leaving hws as Nothing, so only a received
                ' response is read.
                hws = hwr.GetResponse()
            Catch ex As Exception

            End Try


            If hws Is Nothing = False Then


                Dim MyString As String = String.Empty
                If hws.StatusCode = HttpStatusCode.OK Then
                    Using sr As Stream = hws.GetResponseStream()
                        Using srr As StreamReader = New StreamReader(sr, System.Text.Encoding.UTF8)
                            ' Reading the body to the end waits until the page has finished
                            ' producing its output.
                            MyString = srr.ReadToEnd()
                            hws.Close()
                            srr.Close()
                        End Using
                    End Using
                End If


            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Collects one update step for each plugin.xml at any depth under folderPath, whose path is
    ''' the folder holding that XML. Entries with no name or a version of 0 or less are skipped. An
    ''' enumeration error returns the steps gathered so far.
    ''' </summary>
    Private Function ReadUpdatePluginFolder(ByVal folderPath As String) As List(Of UpdatePluginFolder)
        Dim files As FileInfo()
        Dim pluginFolderInfo As New List(Of UpdatePluginFolder)
        Try
            Dim dirInfo As New DirectoryInfo(folderPath)
            files = dirInfo.GetFiles("plugin.xml", SearchOption.AllDirectories)
            Dim reader As New PluginXMLReader
            Dim update As UpdatePluginFolder
            For Each f As FileInfo In files
                reader.ReadXMLAttributesfromXMLFile(f.FullName)
                update = New UpdatePluginFolder
                If String.IsNullOrEmpty(reader.Version) = False Then
                    ' Versions are read with the invariant culture, so "1.5" reads as 1.5 whatever
                    ' the machine's decimal mark; one that doesn't parse reads as 0 and is dropped.
                    Decimal.TryParse(reader.Version, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, update.Version)
                    update.PluginName = reader.Name
                    ' UpdatePlugin later copies this whole folder, not just the XML.
                    update.PluginPath = f.DirectoryName
                    If String.IsNullOrEmpty(update.PluginName) = False And update.Version > 0 Then
                        pluginFolderInfo.Add(update)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return pluginFolderInfo
    End Function
    ''' <summary>
    ''' Deletes the selected plugin's folder after confirmation and rebuilds the list.
    ''' </summary>
    Private Sub mnuPluginDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPluginDelete.Click
        If lstvPlugin.Items.Count = 0 Then Exit Sub
        If lstvPlugin.SelectedItems.Count = 0 Then Exit Sub
        Dim pluginPath As String
        Try
            If MsgBox("Are you sure to delete this plugin ?", MsgBoxStyle.YesNo, "Delete") = MsgBoxResult.Yes Then
                ' The path comes from the item's Tag, which is the folder name rather than the
                ' display name.
                pluginPath = Path.Combine(PluginPhysicalPath, lstvPlugin.SelectedItems(0).Tag)
                ' If the folder is already gone, nothing changes and the list is not refreshed.
                If Directory.Exists(pluginPath) = True Then
                    Directory.Delete(pluginPath, True)
                    lstvPlugin.SelectedItems(0).Remove()
                    LoadPlugin()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected plugin in the desktop's default handler. The URL uses the PLUGINPORTNO
    ''' option (14220 when unset), not the update-server port, and an unparsable value gives port 0.
    ''' Errors are ignored.
    ''' </summary>
    Private Sub mnuPluginOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPluginOpen.Click
        Try
            Dim portNo As Integer = 0
            Integer.TryParse(ConfigOpt.GetOption("PLUGINPORTNO", "14220"), portNo)

            ' The menu is enabled only while an item is selected, so SelectedItems(0) exists when
            ' the menu is clicked.
            Dim pluginName As String = lstvPlugin.SelectedItems(0).Tag

            Dim hostAddress As String = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName()).AddressList.GetValue(0).ToString()

            Dim host As String = String.Format("{0}:{1}", hostAddress, portNo)
            Dim url As String = String.Format("http://{0}/{1}", host, pluginName)

            Func.OpenWithDesktop(url)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub lstvPlugin_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstvPlugin.ColumnClick
        SortingListView(lstvPlugin, e)
    End Sub

    Private Sub lstvPlugin_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lstvPlugin.ItemSelectionChanged
        ' Keeps Open and Delete enabled exactly while something is selected.
        If lstvPlugin.SelectedItems.Count > 0 Then
            mnuPluginOpen.Enabled = True
            mnuPluginDelete.Enabled = True
        Else
            mnuPluginOpen.Enabled = False
            mnuPluginDelete.Enabled = False
        End If
    End Sub
#End Region

#Region "Central log"
    ''' <summary>
    ''' Fills the user combo box with DisplayName shown and LoginName as the value.
    ''' </summary>
    Private Sub LoadCentralLogUsers()
        Dim arrDTO() As BELREDOR.OMLSDB.DTO.User = gLS.GetUserList()

        ' DataSource is cleared first because Items cannot be changed while a data source is
        ' bound.
        cboCLUser.DataSource = Nothing
        cboCLUser.Items.Clear()
        cboCLUser.DisplayMember = "DisplayName"
        cboCLUser.ValueMember = "LoginName"
        cboCLUser.DataSource = arrDTO
        ' The first user is preselected, which requires the user list to have at least one entry.
        cboCLUser.SelectedIndex = 0

    End Sub
#Region "View current  user Central log"
    ''' <summary>
    ''' Reads ChatLogPath\&lt;day folder&gt;\&lt;LoginName&gt;.csv for each day folder in the chosen
    ''' range into one table. A day-heading row comes before each day's messages. Always returns
    ''' True, and failure shows only as lblCLFailure.
    ''' </summary>
    Public Function ViewUserCentralLog() As Boolean
        Dim hasRows As Boolean = False
        Dim chatLogPath As String = ConfigOpt.GetOption("ChatLogPath", "")
        Dim fileName As String
        Dim fromDate, toDate As Date
        Dim lastTo As String = String.Empty
        Dim lastFrom As String = String.Empty
        Try
            lblCLLoading.Visible = True
            lblCLFailure.Visible = False


            ' Round-tripping through the short-date string drops the time, so the range compares
            ' whole days.
            fromDate = dtpCLFrom.Value.ToString("d")
            toDate = dtpCLTo.Value.ToString("d")
            ' SelectedValue is the LoginName, because LoadCentralLogUsers sets that as
            ' ValueMember.
            fileName = String.Format("{0}.csv", cboCLUser.SelectedValue)
            Dim dirInfo As New DirectoryInfo(chatLogPath)
            Dim userDirectories As DirectoryInfo() = dirInfo.GetDirectories()
            ' Only NTFS lists folders by name: sorting the yyyyMMdd names keeps the days in date order.
            Array.Sort(userDirectories, Function(a, b) String.CompareOrdinal(a.Name, b.Name))
            Dim directoryName As String
            Dim csvPath As String
            Dim directoryDate As DateTime
            Dim dt As New DataTable
            Dim chatrow As DataRow
            Dim toggle As Boolean = False

            dt.Columns.Add("Logtime")
            dt.Columns.Add("Fromuser")
            dt.Columns.Add("Touser")
            dt.Columns.Add("Message")
            For Each di As DirectoryInfo In userDirectories
                directoryName = di.Name
                csvPath = Path.Combine(chatLogPath, directoryName, fileName)
                If File.Exists(csvPath) Then
                    ' The first four characters give the year, the next two the month, and the
                    ' last two the day. A folder name that is too short or not a date throws,
                    ' which the Catch ends with the failure label while the grid keeps its
                    ' previous contents.
                    directoryDate = directoryName.Substring(0, 4) & "/" & _
                    directoryName.Substring(4, 2) & "/" & _
                    directoryName.Substring(directoryName.Length - 2, 2)

                    ' Both ends of the range are inclusive.
                    If (directoryDate >= fromDate And directoryDate <= toDate) Then
                        Using parser As New FileIO.TextFieldParser(csvPath)
                            ' Lines starting with "#" are skipped, and quoted fields may contain
                            ' commas.
                            parser.CommentTokens = New String() {"#"}
                            parser.SetDelimiters(New String() {","})
                            parser.HasFieldsEnclosedInQuotes = True
                            ' The day-heading row has only the date and empty From, To and
                            ' Message. The styling loop recognises it by those empty users.
                            chatrow = dt.NewRow
                            chatrow("Logtime") = directoryDate.ToString("MMM dd, yyyy")
                            chatrow("Fromuser") = String.Empty
                            chatrow("Touser") = String.Empty
                            chatrow("Message") = String.Empty
                            dt.Rows.Add(chatrow)
                            While Not parser.EndOfData
                                Dim inputRow As String()
                                inputRow = parser.ReadFields()
                                chatrow = dt.NewRow
                                ' A line needs at least four fields, or the index throws and
                                ' loading stops. Any extra fields are ignored.
                                chatrow("Logtime") = inputRow(0)
                                chatrow("Fromuser") = inputRow(1)
                                chatrow("Touser") = inputRow(2)
                                chatrow("Message") = inputRow(3)
                                dt.Rows.Add(chatrow)
                            End While
                        End Using
                    End If
                End If
            Next
            dgvCentralLog.DataSource = Nothing
            If dt.Rows.Count > 0 Then
                ' The failure label appears only when nothing was loaded or an exception occurred.
                hasRows = True
                ' With AutoGenerateColumns off, the grid shows only its own predefined columns,
                ' filled from these column names.
                dgvCentralLog.AutoGenerateColumns = False
                ' The unsorted view keeps grid rows in table order, so rowIndex addresses the same
                ' row in both.
                dgvCentralLog.DataSource = dt.DefaultView
                Dim rowIndex As Integer = 0
                lastFrom = String.Empty
                lastTo = String.Empty
                toggle = False

                ' The shading flips to the other colour whenever the user pair changes, in either
                ' direction. A reply B to A stays with A to B. The row right after a heading never
                ' flips. For example, A→B (plain), B→A (plain), A→C (gray), heading (flips back),
                ' D→E (plain).
                For Each dr As DataRow In dt.Rows
                    If Not ((lastFrom = dr("Fromuser") And lastTo = dr("Touser")) Or _
                    (lastFrom = dr("Touser") And lastTo = dr("Fromuser"))) Then
                        If Not String.IsNullOrEmpty(lastFrom) AndAlso Not String.IsNullOrEmpty(lastTo) Then
                            toggle = Not toggle
                        End If
                        lastFrom = dr("Fromuser")
                        lastTo = dr("Touser")
                    End If
                    If toggle = True Then
                        dgvCentralLog.Rows(rowIndex).DefaultCellStyle.BackColor = Color.LightGray
                    End If

                    ' Heading rows, and any CSV line with both users empty, are shown yellow and
                    ' bold, overriding gray.
                    If String.IsNullOrEmpty(lastFrom) AndAlso String.IsNullOrEmpty(lastTo) Then
                        dgvCentralLog.Rows(rowIndex).DefaultCellStyle.BackColor = Color.Yellow
                        dgvCentralLog.Rows(rowIndex).DefaultCellStyle.Font = New Font("Arial", 9.0!, FontStyle.Bold)
                    End If
                    rowIndex = rowIndex + 1
                Next

            End If
        Catch ex As Exception

        Finally
            If hasRows = False Then
                lblCLFailure.Visible = True
            End If
            lblCLLoading.Visible = False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Decodes the bytes with code page 1252, one character per byte.
    ''' </summary>
    Public Shared Function BytesToString(ByVal bytes() As Byte) As String
        Return System.Text.Encoding.GetEncoding(1252).GetString(bytes)
    End Function
#End Region
    ''' <summary>
    ''' Fits the grid to the panel with 50 pixels less width and a 20-pixel bottom margin. The
    ''' loading label is laid over the grid, inset by one pixel on each side.
    ''' </summary>
    Private Sub ResizeCentralLogCtrl()
        dgvCentralLog.Width = pnlCentralLog.Width - 50
        dgvCentralLog.Height = pnlCentralLog.Height - dgvCentralLog.Top - 20

        lblCLLoading.Width = dgvCentralLog.Width - 2
        lblCLLoading.Height = dgvCentralLog.Height - 2
        lblCLLoading.Top = dgvCentralLog.Top + 1
        lblCLLoading.Left = dgvCentralLog.Left + 1
    End Sub

    Private Sub CentralLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CentralLogToolStripMenuItem.Click
        resetButtons()

        If pnlCentralLog.Visible = False Then
            pnlCentralLog.Visible = True
        End If

        ' The user list is reloaded each time the panel is opened, so the selection returns to the
        ' first user.
        LoadCentralLogUsers()
        ResizeCentralLogCtrl()

    End Sub

    ''' <summary>
    ''' The result is not checked here, because the labels already show the outcome.
    ''' </summary>
    Private Sub btnCLGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCLGo.Click
        ViewUserCentralLog()

    End Sub


#End Region

    ''' <summary>
    ''' Only visible panels are re-laid out.
    ''' </summary>
    Private Sub Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If pnlPlugin.Visible = True Then
            ResizePluginCtrl()
        End If

        If pnlCentralLog.Visible Then
            ResizeCentralLogCtrl()
        End If

        If pnlClusterLinkserver.Visible Then
            ResizeClusterLinkserverCtrl()
        End If
    End Sub

    Private Sub UserImportExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserImportExportToolStripMenuItem.Click
        Dim frm As New frmUserImportExport

        Try
            frm.Text = "User Import Export"
            ' Errors raised while opening the form are shown as a message.
            frm.Show_Dialog(Me)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        frm = Nothing
    End Sub


End Class
