' Compatibility shim for the stand-in database server: MariaDB 10.11 stands in for
' SQL Server / SQL Server Compact. It patches two faults of MySql.Data 6.9.x against
' MariaDB 10.10+ that no connection-string or server setting avoids:
'   1. SHOW COLLATION lists the uca1400 collations with a NULL Id, so Driver.LoadCharacterSets
'      fails in Open() with an InvalidCastException;
'   2. the charset name utf8mb3 is unknown to MySql.Data ("Character set 'utf8mb3' is not supported").
' Call MariaDbCompat.Apply() once before the first MySqlConnection.Open() (e.g. from a DbContext's
' Shared Sub New); further calls do nothing.
Imports System.Reflection
Imports HarmonyLib
Imports MySql.Data.MySqlClient

Public Module MariaDbCompat

    Private ReadOnly Gate As New Object()
    Private Applied As Boolean

    ''' <summary>Replaces MySql.Data's internal Driver.LoadCharacterSets; once per process, thread-safe.</summary>
    Public Sub Apply()
        SyncLock Gate
            If Applied Then Return
            Dim driver = GetType(MySqlConnection).Assembly.GetType("MySql.Data.MySqlClient.Driver", True)
            Dim original = AccessTools.Method(driver, "LoadCharacterSets", {GetType(MySqlConnection)})
            Dim prefix = GetType(MariaDbCompat).GetMethod(NameOf(LoadCharacterSets), BindingFlags.NonPublic Or BindingFlags.Static)
            Call New Harmony("MySqlCompat.MariaDbCompat").Patch(original, New HarmonyMethod(prefix))
            Applied = True
        End SyncLock
    End Sub

    ' Harmony prefix standing in for Driver.LoadCharacterSets(connection); ___charSets is the driver's
    ' private field charSets. Returning False skips the original method.
    Private Function LoadCharacterSets(connection As MySqlConnection, ByRef ___charSets As Dictionary(Of Integer, String)) As Boolean
        Dim sets As New Dictionary(Of Integer, String)()
        Using cmd As New MySqlCommand("SHOW COLLATION WHERE Id IS NOT NULL", connection),
              reader = cmd.ExecuteReader()
            While reader.Read()
                Dim name = reader.GetString(reader.GetOrdinal("Charset"))
                sets(Convert.ToInt32(reader("Id"))) = If(name = "utf8mb3", "utf8", name)
            End While
        End Using
        ___charSets = sets
        Return False
    End Function

End Module
