' A Windows Forms admin console that opens on a services or link server view, handles keyboard
' shortcuts for the visible list, and shows server status in the tool strip. On load it fills the
' services table, reads the licence and registration values, then starts polling a named pipe.
' Polling runs once on a background thread and again on each timer tick. Both run off the UI
' thread, so the status setters marshal back through Invoke. Ctrl+E/Enter edit, Ctrl+N creates and
' Delete removes, routed to the list or the cluster link server panel, whichever is visible.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Timers
Imports BELREDOR
Imports ServiceHosting
Imports System.ServiceProcess
Imports BaseTypes
Imports System.Text
Imports System.Net.Sockets

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkADAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtLDAPHostName As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents CentralLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPluginPortNo As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnSavePluginSettings As System.Windows.Forms.Button
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents dtpCLTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpCLFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dgvCentralLog As System.Windows.Forms.DataGridView
    Friend WithEvents lblCLFailure As System.Windows.Forms.Label
    Friend WithEvents colTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFrom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMessage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Looked up by its item name "ToolStripLSProStatus" in SetLSLicenseKeyStatus.
    ''' </summary>
    Friend WithEvents ToolStripLSProStatus As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblBtnClusterLinkServer As System.Windows.Forms.Label
    Friend WithEvents btnClusterLinkServer As System.Windows.Forms.PictureBox
    Friend WithEvents cmsClusterLinkserver As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuClusterLinkserverNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClusterLinkserverEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuClusterLinkserverDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCLSNewUserCount As System.Windows.Forms.Label
    Friend WithEvents pnlClusterLinkserver As System.Windows.Forms.Panel
    Friend WithEvents btnSaveIdentification As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtIdentificationName As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    ''' <summary>
    ''' Target of the Enter, Ctrl+E, Ctrl+N and Delete shortcuts whenever lstView is hidden and the
    ''' cluster panel is shown.
    ''' </summary>
    Friend WithEvents lstvClusterLinkserver As System.Windows.Forms.ListView
    Friend WithEvents picAddClusterLinkserver As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuClusterLinkserverRefresh As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Each shortcut reuses an existing menu or double-click handler with Nothing arguments.
    ''' lstView is checked first, so the cluster panel is only acted on while lstView is hidden.
    ''' </summary>
    Private Sub Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.E
                    If lstView.Visible = True Then
                        lstView_DoubleClick(Nothing, Nothing)
                    ElseIf pnlClusterLinkserver.Visible = True Then
                        lstvClusterLinkserver_DoubleClick(Nothing, Nothing)
                    End If
                Case Keys.N
                    If lstView.Visible = True Then
                        ' The list's Tag picks the handler; any Tag other than "GROUP" or "USER"
                        ' makes Ctrl+N do nothing.
                        Select Case lstView.Tag
                            Case "GROUP"
                                mnuGroupNew_Click(Nothing, Nothing)
                            Case "USER"
                                mnuUserNew_Click(Nothing, Nothing)
                        End Select
                    ElseIf pnlClusterLinkserver.Visible = True Then
                        mnuClusterLinkserverNew_Click(Nothing, Nothing)
                    End If
            End Select
        Else
            Select Case e.KeyCode
                Case Keys.Return
                    If lstView.Visible = True Then
                        lstView_DoubleClick(Nothing, Nothing)
                    ElseIf pnlClusterLinkserver.Visible = True Then
                        lstvClusterLinkserver_DoubleClick(Nothing, Nothing)
                    End If
                Case Keys.Delete
                    If lstView.Visible = True Then
                        Select Case lstView.Tag
                            Case "GROUP"
                                mnuGroupDelete_Click(Nothing, Nothing)
                            Case "USER"
                                mnuUserDelete_Click(Nothing, Nothing)
                        End Select
                    ElseIf pnlClusterLinkserver.Visible = True Then
                        mnuClusterLinkserverDelete_Click(Nothing, Nothing)
                    End If
            End Select
        End If
    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Row 0 of m_services describes one service: its name, two display names, a port text and
        ' its executable. The second port comes from the PLUGINPORTNO option, defaulting to
        ' "14220".
        m_services(0, 0) = "VeldaLorLS"
        m_services(0, 1) = "VeldaLor Server Pro"
        m_services(0, 2) = "VeldaLor Server Pro"
        m_services(0, 3) = "TCP:14221, " & ConfigOpt.GetOption("PLUGINPORTNO", "14220")
        m_services(0, 4) = "VeldaLorServerService.exe"


        ' The plugin path is replaced only when the app setting exists; otherwise
        ' PluginPhysicalPath keeps its prior value.
        If Not System.Configuration.ConfigurationSettings.AppSettings("PluginPhysicalPath") _
            Is Nothing Then
            PluginPhysicalPath = _
                System.Configuration.ConfigurationSettings.AppSettings("PluginPhysicalPath")
        End If

        ' The database connection is opened here only if gLS has not already been set up.
        If gLS Is Nothing Then
            OpenDBConnection()
        End If

        Dim IsLicensed As Boolean = CheckVersionLicense(True)
        ' The services view opens only when the licence checks out and a company name decrypts to
        ' non-empty text; otherwise the link server view opens. SaveSettings encrypts it under "OM".
        If IsLicensed And Not String.IsNullOrEmpty(DecryptStr(ConfigOpt.GetOption("CompanyName", ""), "OM")) Then
            btnServices_Click(Nothing, Nothing)
        Else
            btnLinkServer_Click(Nothing, Nothing)
        End If
        GetMaxUsers()

        ' A background thread does not keep the process alive after the form closes. It runs one
        ' immediate poll, and the timer repeats it.
        _pipeThread = New Thread(AddressOf PollServerStatus)
        _pipeThread.IsBackground = True
        _pipeThread.Start()
        If IsLicensed Then RefreshStatusText()

        ' Elapsed fires on a thread-pool thread, so PollServerStatus must marshal its UI updates.
        _refreshTimer = New System.Timers.Timer()
        _refreshTimer.Interval = _refreshInterval
        _refreshTimer.Enabled = True
        AddHandler _refreshTimer.Elapsed, AddressOf RefreshTimer_Elapsed

        Dim args() As String = Environment.GetCommandLineArgs

        ' For an argument starting with "uninstall", items are selected one at a time and stop is
        ' called after each. Selection accumulates, so the last call sees every item selected. The
        ' form then closes.
        For cmd As Integer = 0 To args.Length - 1
            If args(cmd).StartsWith("uninstall") Then
                Dim l As ListViewItem
                For Each l In lstView.Items
                    l.Selected = True
                    mnuServiceStop_Click(Nothing, Nothing)
                Next
                Me.Close()
            End If
        Next
        ' The "clear password" menu is disabled when no stored screen password decrypts to text.
        If String.IsNullOrEmpty(DecryptStr(GetSetting(Application.ProductName, "Screen", "Passw", ""), "ENC_KEY_PLACEHOLDER")) Then ClearPasswordToolStripMenuItem.Enabled = False

        SetNewClusterUserAvailableCount()
    End Sub

    Private Sub GetMaxUsers()
        Dim key As New KeyValidation
        ' SaveSettings encrypts the registration ID under "OM".
        Dim OMRegID As String = DecryptStr(ConfigOpt.GetOption("OMRegID", ""), "OM")
        If Not String.IsNullOrEmpty(OMRegID) Then
            ' Dashes are removed and the first two characters dropped before the licence lookup.
            ' For example, "AB-1234-5678" becomes "AB12345678" and then "12345678". When the ID is
            ' empty, MaxUsers is left unchanged.
            MaxUsers = key.GetLicense(Mid(Replace(OMRegID, "-", ""), 3))

        End If
    End Sub
    Private Sub Main_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the polling thread, which may be blocked in CallNamedPipe for up to its 30-second
        ' timeout.
        _pipeThread.Abort()
    End Sub

    Private Sub RefreshTimer_Elapsed()
        ' The interval is reapplied on every tick, so a changed _refreshInterval takes effect from
        ' the next tick.
        _refreshTimer.Interval = _refreshInterval
        PollServerStatus()
    End Sub

    Private Sub PollServerStatus()
        Dim rString As String
        Dim mString() As String
        Dim strBytes As Integer
        Dim bufSize As Int32 = 1023
        Dim ret As Integer
        ' bufSize 1023 gives a 1024-byte array, since VB array bounds are inclusive.
        Dim buf(bufSize) As Byte
        buf(0) = 0

        Try
            ' The call waits up to 30000 ms for the pipe. A return of 0 is treated as no reply.
            ret = CallNamedPipe("\\.\pipe\VeldaLorLS", bufSize, Len(bufSize), buf(0), bufSize, strBytes, 30000)
            If ret > 0 Then
                ' The buffer is trimmed to the bytes actually read before decoding, so unused
                ' trailing bytes are dropped.
                ReDim Preserve buf(strBytes - 1)
                rString = System.Text.Encoding.ASCII.GetString(buf)
            Else
                rString = ""
            End If

            If String.IsNullOrEmpty(rString) = False Then
                Try
                    ' The reply must hold exactly two parts separated by "<D>". For example,
                    ' "Running<D>Connected" sets the server status to "Running" and the chat
                    ' status to "Connected". Any other shape is ignored, and an empty part leaves
                    ' its label unchanged.
                    mString = Split(rString, "<D>")
                    If mString.Length = 2 Then
                        If mString(0).Length > 0 Then SetLSStatus(Me, mString(0))
                        If mString(1).Length > 0 Then SetCSStatus(Me, mString(1))
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Off the UI thread, this re-invokes itself synchronously on the form's thread with the same
    ''' arguments, then takes the Else branch.
    ''' </summary>
    Private Sub SetLSStatus(ByVal frm As Main, ByVal text As String)
        ' checks if calling thread is not the
        ' main UI thread
        If frm.InvokeRequired Then
            Dim args() = {frm, text}
            frm.Invoke(New SetTextDelegate(AddressOf SetLSStatus), args)
        Else
            frm.tStrip.Items("ToolStripLSStatus").Text = "VeldaLor Server Status: " & text
            ' Any text containing "Err", such as "Error: timeout", is shown in red; all other text
            ' is black.
            If InStr(text, "Err") > 0 Then
                frm.tStrip.Items("ToolStripLSStatus").ForeColor = Drawing.Color.Red
            Else
                frm.tStrip.Items("ToolStripLSStatus").ForeColor = Drawing.Color.Black
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same marshalling and "Err" colouring rule as SetLSStatus, but for the chat server
    ''' label.
    ''' </summary>
    Private Sub SetCSStatus(ByVal frm As Main, ByVal text As String)
        ' checks if calling thread is not the
        ' main UI thread
        If frm.InvokeRequired Then
            Dim args() = {frm, text}
            frm.Invoke(New SetTextDelegate(AddressOf SetCSStatus), args)
        Else
            frm.tStrip.Items("ToolStripCSStatus").Text = "Chat Server Connection: " & text
            If InStr(text, "Err") > 0 Then
                frm.tStrip.Items("ToolStripCSStatus").ForeColor = Drawing.Color.Red
            Else
                frm.tStrip.Items("ToolStripCSStatus").ForeColor = Drawing.Color.Black
            End If
        End If
    End Sub


    ''' <summary>
    ''' Marshals like the other setters, but always shows the text in red.
    ''' </summary>
    Private Sub SetLSLicenseKeyStatus(ByVal frm As Main, ByVal text As String)
        ' checks if calling thread is not the
        ' main UI thread
        If frm.InvokeRequired Then
            Dim args() = {frm, text}
            frm.Invoke(New SetTextDelegate(AddressOf SetLSLicenseKeyStatus), args)
        Else
            frm.tStrip.Items("ToolStripLSProStatus").Text = text
            frm.tStrip.Items("ToolStripLSProStatus").ForeColor = Drawing.Color.Red
        End If
    End Sub

End Class
