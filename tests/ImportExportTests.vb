''' <summary>
''' The user import/export wizard (job A10) through its own code: export, the sample template, the
''' CSV reader and the import (new, overwrite, skip). The wizard is made but never shown; its save
''' dialog is answered "OK" in this process (Dialogs), so no test waits on it.
''' The users and groups a test adds are removed afterwards.
''' </summary>
<TestFixture>
Public Class ImportExportTests
    Private _dir As String
    Private _savedDir As String
    Private _wizard As AlreNex.frmUserImportExport
    Private ReadOnly _logins As New List(Of String)
    Private ReadOnly _groups As New List(Of String)

    <SetUp>
    Public Sub NewWizard()
        OpenOptions(db:=True)
        ' The wizard writes its files under the program folder (the current directory).
        _dir = Path.Combine(Path.GetTempPath(), "importexport_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_dir)
        _savedDir = Environment.CurrentDirectory
        Environment.CurrentDirectory = _dir
        _wizard = New AlreNex.frmUserImportExport()
    End Sub

    <TearDown>
    Public Sub RemoveWhatWasAdded()
        Environment.CurrentDirectory = _savedDir
        _wizard.Dispose()
        Directory.Delete(_dir, True)
        Remove(_logins, _groups)
    End Sub

    ''' <summary>Removes these users and groups from the test database and empties both lists.</summary>
    Friend Shared Sub Remove(logins As List(Of String), groups As List(Of String))
        Using db As New OMLSEntities
            db.om_user_master.RemoveRange(db.om_user_master.Where(Function(u) logins.Contains(u.login_name)))
            db.om_group_master.RemoveRange(db.om_group_master.Where(Function(g) groups.Contains(g.name)))
            db.SaveChanges()
        End Using
        logins.Clear()
        groups.Clear()
    End Sub

    ''' <summary>Next on the first step with the file chosen, then these users ticked in the list and Import.</summary>
    Private Sub ImportFile(csvPath As String, overwrite As Boolean, ParamArray logins As String())
        _wizard.rdoUserImport.Checked = True
        _wizard.txtImportPath.Text = csvPath
        _wizard.Tag = AlreNex.frmUserImportExport.WizardEnum.Main
        Run(_wizard, "btnNext_Click", Nothing, EventArgs.Empty)
        For Each row As DataGridViewRow In _wizard.dgvADUsersList.Rows
            row.Cells("dcSelect").Value = logins.Contains(CStr(row.Cells("dcLoginName").Value))
        Next
        _wizard.rdoOverwrite.Checked = overwrite
        _wizard.rdoSkip.Checked = Not overwrite
        Run(_wizard, "btnImport_Click", Nothing, EventArgs.Empty)
    End Sub

    Private Function Counts() As String
        Return $"{_wizard.lblNewUsers.Text} new, {_wizard.lblProcessUser.Text} {_wizard.lblProcessUserCount.Text}"
    End Function

    Friend Shared Function Row(login As String) As om_user_master
        Using db As New OMLSEntities
            Return db.om_user_master.SingleOrDefault(Function(u) u.login_name = login)
        End Using
    End Function

    <Test>
    Public Sub ExportThenImportTheSameUsers()
        _logins.AddRange({"ie_gone", "ie_kept"})
        SetUpRun.AddUser("ie_gone", "U", SetUpRun.SalesID)
        SetUpRun.AddUser("ie_kept", "M", SetUpRun.SalesID)
        Dim args As Object() = {String.Empty}
        Assert.IsTrue(CBool(Run(_wizard, "ExportUsers", args)))
        Dim exported = CStr(args(0))
        Assert.AreEqual(Path.Combine(_dir, "Temp", $"LSproUsers_{Now:yyyyMMdd}.csv"), exported)
        Dim hash = Row("ie_gone").password
        Using db As New OMLSEntities
            db.om_user_master.Remove(db.om_user_master.Single(Function(u) u.login_name = "ie_gone"))
            db.om_user_master.Single(Function(u) u.login_name = "ie_kept").display_name = "Changed, here"
            db.SaveChanges()
        End Using

        ' Skip: the missing user comes back with the exported (hashed) password kept; the other stays.
        ImportFile(exported, False, "ie_gone", "ie_kept")
        Assert.AreEqual("1 new, Skipped Users: 1", Counts())
        Assert.AreEqual(hash, Row("ie_gone").password)
        Assert.IsTrue(LSPro.ValidateUser("ie_gone", "ie_gone").Status = LoginStatus.Success)
        Assert.AreEqual("Changed, here", Row("ie_kept").display_name)

        ' Overwrite: both are written again from the file.
        ImportFile(exported, True, "ie_gone", "ie_kept")
        Assert.AreEqual("0 new, Updated Users: 2", Counts())
        Assert.AreEqual("IE_KEPT", Row("ie_kept").display_name)
        Assert.AreEqual("M", Row("ie_kept").role)
        Assert.AreEqual(SetUpRun.SalesID, Row("ie_kept").group_id)
    End Sub

    <Test>
    Public Sub SampleTemplateImportsWithHashedPasswordAndNewGroup()
        _logins.Add("sam")
        _groups.Add("Accounts")
        Assert.IsTrue(CBool(Run(_wizard, "DownloadSampleTemplate")))
        Dim template = Path.Combine(_dir, "UserTemplate.csv")
        Dim table = New AlreNex.CSVImportExport().CsvToDataTable(template)
        Assert.AreEqual({"DisplayName", "GroupName", "Gender", "LoginName", "Password", "Role", "Email", "Phone"},
                        table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.AreEqual(2, table.Rows.Count)

        ImportFile(template, False, "sam")
        Assert.AreEqual("1 new, Skipped Users: 0", Counts())
        Dim sam = Row("sam")
        Assert.AreEqual(New OMLSDB.LSDb(OMLSDB.Config.GetSqlCePath()).Md5AddSecret("1234"), sam.password)
        Assert.AreEqual("105550100102", sam.mobile_phone)
        Using db As New OMLSEntities
            Assert.AreEqual("Accounts", db.om_group_master.Single(Function(g) g.group_id = sam.group_id).name)
        End Using
    End Sub

    <Test>
    Public Sub CsvToDataTableReadsQuotedFields()
        Dim csv = Path.Combine(_dir, "hand.csv")
        File.WriteAllLines(csv, {"LoginName,DisplayName,Email", "ann,""Smith, Ann"",ann@example.local", """bo """"b"""""",Bo,"})
        Dim table = New AlreNex.CSVImportExport().CsvToDataTable(csv)
        Assert.AreEqual("Users", table.TableName)
        Assert.AreEqual({"LoginName", "DisplayName", "Email"}, table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.AreEqual({"ann", "Smith, Ann", "ann@example.local"}, table.Rows(0).ItemArray)
        Assert.AreEqual({"bo ""b""", "Bo", ""}, table.Rows(1).ItemArray)
    End Sub
End Class
