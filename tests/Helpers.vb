Imports System.Configuration
Imports HarmonyLib

''' <summary>What several fixtures set up the same way.</summary>
Friend Module Fixtures
    Friend ReadOnly ConnectionString As String = ConfigurationManager.ConnectionStrings("OMLSEntities").ConnectionString

    ''' <summary>Opens the options file beside the tests unless one is open; with db, the default database unless one is open.</summary>
    Sub OpenOptions(Optional db As Boolean = False)
        If ConfigOpt.ConfigFileName Is Nothing Then ConfigOpt.Initialize(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigOpt.DefaultFileName))
        If db AndAlso AlreNex.modCommon.gLS Is Nothing Then AlreNex.modCommon.gLS = New LSDb(Config.GetSqlCePath())
    End Sub

    Function NewName(ByVal prefix As String) As String
        Return prefix & "_" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    Function AddGroup(ByVal name As String) As Integer
        Return AlreNex.modCommon.gLS.AddGroup(New DTO.Group With {.GroupName = name, .FilterType = ""})
    End Function
End Module

''' <summary>Private members, as the tests reach them.</summary>
Friend Module Privates
    Function Run(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim method = target.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).
            Single(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Try
            Return method.Invoke(target, args)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub
End Module

''' <summary>
''' Answers the program's message boxes (Yes unless Clear is told otherwise), its forms' dialogs
''' (Cancel) and its file dialogs (OK, keeping the offered file) in this process, recording the boxes
''' and forms, so that no test waits on a modal window. SetUpRun patches once per run.
''' </summary>
Friend Module Dialogs
    Friend ReadOnly Shown As New List(Of String)
    Private ReadOnly Patches As New Harmony("tests.dialogs")
    Private _answer As MsgBoxResult = MsgBoxResult.Yes

    Sub Patch()
        ' Mono's Interaction.MsgBox is a short forwarder to OnMono.MsgBox, which shows the box.
        Patches.Patch(If(AccessTools.Method("Microsoft.VisualBasic.OnMono:MsgBox"), GetType(Interaction).GetMethod("MsgBox")),
                      prefix:=New HarmonyMethod(GetType(Dialogs), NameOf(MsgBoxInstead)))
        Patches.Patch(AccessTools.Method(GetType(Form), "ShowDialog", {GetType(IWin32Window)}), prefix:=New HarmonyMethod(GetType(Dialogs), NameOf(ShowDialogInstead)))
        Patches.Patch(GetType(CommonDialog).GetMethod("ShowDialog", Type.EmptyTypes), prefix:=New HarmonyMethod(GetType(Dialogs), NameOf(FileDialogOk)))
    End Sub

    Sub Unpatch()
        Patches.UnpatchAll(Patches.Id)
    End Sub

    ''' <summary>Forgets what was shown; message boxes are answered with answer from now on.</summary>
    Sub Clear(Optional answer As MsgBoxResult = MsgBoxResult.Yes)
        SyncLock Shown
            Shown.Clear()
            _answer = answer
        End SyncLock
    End Sub

    Private Function MsgBoxInstead(__0 As Object, ByRef __result As MsgBoxResult) As Boolean
        SyncLock Shown
            Shown.Add(CStr(__0))
        End SyncLock
        __result = _answer
        Return False
    End Function

    Private Function ShowDialogInstead(__instance As Form, ByRef __result As DialogResult) As Boolean
        SyncLock Shown
            Shown.Add(__instance.GetType().Name)
        End SyncLock
        __result = DialogResult.Cancel
        Return False
    End Function

    Private Function FileDialogOk(ByRef __result As DialogResult) As Boolean
        __result = DialogResult.OK
        Return False
    End Function
End Module
