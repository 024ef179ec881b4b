''' <summary>
''' Keeps process-wide name/value option strings in a shared DataSet that is saved as XML.
''' Initialize must run first: it reads the file if it exists, or else creates an empty ConfigValues
''' table whose Name and Value columns are written as XML attributes. GetOption returns the default
''' until that happens, but SetOption and Store need the DataSet. Lookups filter the table's
''' DefaultView by name and double any single quotes, so names containing an apostrophe still match;
''' the first matching row wins. SetOption updates that row or appends a new one. Store writes to
''' the last file name used and refuses to write when the read failed, and Reload discards unsaved
''' changes.
''' </summary>
Public Class ConfigOpt
    ''' <summary>The options file's name in the program folder; the chat server reads the same file.</summary>
    Public Const DefaultFileName As String = "ConfigOpt.xml"

    ' Storage
    Private Shared DSoptions As DataSet

    Private Shared mConfigFileName As String
    Public Shared ReadOnly Property ConfigFileName() As String
        Get
            Return mConfigFileName
        End Get
    End Property

    ' Methods
    Public Shared Sub Initialize(ByVal ConfigFile As String)
        mConfigFileName = ConfigFile
        DSoptions = New DataSet("ConfigOpt")
        If IO.File.Exists(ConfigFile) Then
            ' An unreadable or malformed file is not read, and an empty options table is created
            ' instead; the file name is forgotten, so that no Store overwrites the file with it.
            Try
                DSoptions.ReadXml(ConfigFile)
            Catch
                mConfigFileName = Nothing
            End Try
        End If
        If DSoptions.Tables.Count = 0 Then
            Call NewData()
        End If
    End Sub

    Public Shared Sub Reload()
        DSoptions = Nothing
        Initialize(mConfigFileName)
    End Sub

    Private Shared Sub NewData()
        Dim Options As New DataTable("ConfigValues")
        Options.Columns.Add("Name", Type.GetType("System.String"))
        Options.Columns.Add("Value", Type.GetType("System.String"))
        Options.Columns("Name").ColumnMapping = MappingType.Attribute
        Options.Columns("Value").ColumnMapping = MappingType.Attribute
        DSoptions.Tables.Add(Options)
    End Sub

    Public Shared Sub Store()
        If mConfigFileName Is Nothing Then Throw New IO.IOException("The options file could not be read, so it is not written.")
        Store(mConfigFileName)
    End Sub

    Public Shared Sub Store(ByVal ConfigFile As String)
        mConfigFileName = ConfigFile
        DSoptions.WriteXml(ConfigFile)
    End Sub

    Public Shared Function GetOption(ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        If Not DSoptions Is Nothing Then
            Dim dv As DataView
            dv = DSoptions.Tables("ConfigValues").DefaultView
            dv.RowFilter = "Name='" & Replace(Name, "'", "''") & "'"
            If dv.Count > 0 Then
                DefaultValue = dv.Item(0)(1)
            End If
        End If
        Return DefaultValue
    End Function

    Public Shared Sub SetOption(ByVal Name As String, ByVal Value As String)
        Dim dv As DataView
        dv = DSoptions.Tables("ConfigValues").DefaultView
        dv.RowFilter = "Name='" & Replace(Name, "'", "''") & "'"
        If dv.Count > 0 Then
            dv.Item(0)(1) = Value
        Else
            Dim row As DataRow
            row = DSoptions.Tables("ConfigValues").NewRow
            row("Name") = Name
            row("Value") = Value
            DSoptions.Tables("ConfigValues").Rows.Add(row)
        End If
    End Sub

End Class
