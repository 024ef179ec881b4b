Namespace My
    ''' <summary>
    ''' Start-up: the options file in the program's folder is read before the main window loads.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            ConfigOpt.Initialize(IO.Path.Combine(Me.Info.DirectoryPath, ConfigOpt.DefaultFileName))
            Me.MainForm = Global.AlreNex.Main
        End Sub
    End Class
End Namespace
