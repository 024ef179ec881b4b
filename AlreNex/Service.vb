Imports System.Runtime.InteropServices

''' <summary>
''' Installs and starts, or stops and removes, a Windows service through the service control
''' manager (advapi32). Where there is no service control manager the calls fail: InstallService
''' throws, UninstallService returns False.
''' </summary>
Public Class Service
    ''' <summary>
    ''' CreateService needs the manager's create right, which is why full access is asked for rather
    ''' than connect-only.
    ''' </summary>
    Private Const SC_MANAGER_ALL_ACCESS As Integer = &HF003F
    Private Const SERVICE_ALL_ACCESS As Integer = &HF01FF
    ''' <summary>
    ''' The service runs in its own process, starts automatically at boot, and a failure to start is
    ''' logged while startup goes on.
    ''' </summary>
    Private Const SERVICE_WIN32_OWN_PROCESS As Integer = &H10
    Private Const SERVICE_AUTO_START As Integer = 2
    Private Const SERVICE_ERROR_NORMAL As Integer = 1
    Private Const SERVICE_CONTROL_STOP As Integer = 1
    Private Const SERVICE_CONFIG_DESCRIPTION As Integer = 1
    ''' <summary>
    ''' This is the Win32 error CreateService reports when the name is already registered;
    ''' InstallService reacts to it by opening the existing service.
    ''' </summary>
    Private Const ERROR_SERVICE_EXISTS As Integer = 1073

    ''' <summary>
    ''' ControlService fills this on return; UninstallService passes it only because the call
    ''' requires one and never reads it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure SERVICE_STATUS
        Public dwServiceType As Integer
        Public dwCurrentState As Integer
        Public dwControlsAccepted As Integer
        Public dwWin32ExitCode As Integer
        Public dwServiceSpecificExitCode As Integer
        Public dwCheckPoint As Integer
        Public dwWaitHint As Integer
    End Structure

    ''' <summary>
    ''' The string field is marshalled as a pointer to a Unicode string, matching what
    ''' ChangeServiceConfig2W expects for the description level.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure SERVICE_DESCRIPTION
        Public lpDescription As String
    End Structure

    ''' <summary>
    ''' VB Declare statements record the last Win32 error after each call, which
    ''' Marshal.GetLastWin32Error and the argument-less Win32Exception below depend on.
    ''' </summary>
    Private Declare Unicode Function OpenSCManager Lib "advapi32" Alias "OpenSCManagerW" (ByVal machineName As String, ByVal databaseName As String, ByVal desiredAccess As Integer) As IntPtr
    Private Declare Unicode Function CreateService Lib "advapi32" Alias "CreateServiceW" (ByVal hSCManager As IntPtr, ByVal serviceName As String, ByVal displayName As String, ByVal desiredAccess As Integer, ByVal serviceType As Integer, ByVal startType As Integer, ByVal errorControl As Integer, ByVal binaryPathName As String, ByVal loadOrderGroup As String, ByVal tagId As IntPtr, ByVal dependencies As String, ByVal serviceStartName As String, ByVal password As String) As IntPtr
    Private Declare Unicode Function OpenService Lib "advapi32" Alias "OpenServiceW" (ByVal hSCManager As IntPtr, ByVal serviceName As String, ByVal desiredAccess As Integer) As IntPtr
    Private Declare Unicode Function StartService Lib "advapi32" Alias "StartServiceW" (ByVal hService As IntPtr, ByVal numServiceArgs As Integer, ByVal serviceArgVectors As IntPtr) As Boolean
    Private Declare Function ControlService Lib "advapi32" (ByVal hService As IntPtr, ByVal control As Integer, ByRef status As SERVICE_STATUS) As Boolean
    Private Declare Function DeleteService Lib "advapi32" (ByVal hService As IntPtr) As Boolean
    Private Declare Function CloseServiceHandle Lib "advapi32" (ByVal hSCObject As IntPtr) As Boolean
    Private Declare Unicode Function ChangeServiceConfig2 Lib "advapi32" Alias "ChangeServiceConfig2W" (ByVal hService As IntPtr, ByVal infoLevel As Integer, ByRef info As SERVICE_DESCRIPTION) As Boolean

    ''' <summary>
    ''' Installs the service (or opens it when installed already) and starts it.
    ''' </summary>
    Public Shared Function InstallService(ByVal serviceName As String, ByVal displayName As String, ByVal description As String, ByVal servicePath As String) As Boolean
        ' Passing Nothing for machine and database opens the local machine's active services
        ' database.
        Dim scm As IntPtr = OpenSCManager(Nothing, Nothing, SC_MANAGER_ALL_ACCESS)
        ' With no arguments, Win32Exception takes the last Win32 error, so its message says why
        ' the manager could not be opened.
        If scm = IntPtr.Zero Then Throw New System.ComponentModel.Win32Exception()
        Try
            ' The path is wrapped in quotes so a path with spaces, such as one under Program
            ' Files, is read as one executable and not split at the first space.
            Dim svc As IntPtr = CreateService(scm, serviceName, displayName, SERVICE_ALL_ACCESS, SERVICE_WIN32_OWN_PROCESS, SERVICE_AUTO_START, SERVICE_ERROR_NORMAL, """" & servicePath & """", Nothing, IntPtr.Zero, Nothing, Nothing, Nothing)
            ' An existing service is reused as registered; only its description is updated below,
            ' not its path, start type or display name.
            If svc = IntPtr.Zero AndAlso Marshal.GetLastWin32Error() = ERROR_SERVICE_EXISTS Then svc = OpenService(scm, serviceName, SERVICE_ALL_ACCESS)
            If svc = IntPtr.Zero Then Throw New System.ComponentModel.Win32Exception()
            Try
                Dim desc As New SERVICE_DESCRIPTION With {.lpDescription = description}
                ' The result is not checked, so a failed description update still lets the service
                ' start.
                ChangeServiceConfig2(svc, SERVICE_CONFIG_DESCRIPTION, desc)
                ' StartService also fails when the service is already running, so installing over
                ' a running service ends in this exception.
                If Not StartService(svc, 0, IntPtr.Zero) Then Throw New Exception("Unable to start this service. " & New System.ComponentModel.Win32Exception().Message)
                Return True
            Finally
                ' The nested Finally blocks close the service handle before the manager handle,
                ' whether the method returns or throws.
                CloseServiceHandle(svc)
            End Try
        Finally
            CloseServiceHandle(scm)
        End Try
    End Function

    ''' <summary>
    ''' Stops the service and removes it. Returns False when that could not be done.
    ''' </summary>
    Public Shared Function UninstallService(ByVal serviceName As String) As Boolean
        Try
            Dim scm As IntPtr = OpenSCManager(Nothing, Nothing, SC_MANAGER_ALL_ACCESS)
            ' Unlike InstallService, each failure here yields False instead of an exception.
            If scm = IntPtr.Zero Then Return False
            Try
                Dim svc As IntPtr = OpenService(scm, serviceName, SERVICE_ALL_ACCESS)
                If svc = IntPtr.Zero Then Return False
                Try
                    Dim status As New SERVICE_STATUS
                    ' The stop request is not waited on and its result is ignored; DeleteService
                    ' only marks the service for deletion, and Windows removes it once it has
                    ' stopped and its handles are closed.
                    ControlService(svc, SERVICE_CONTROL_STOP, status)
                    Return DeleteService(svc)
                Finally
                    CloseServiceHandle(svc)
                End Try
            Finally
                CloseServiceHandle(scm)
            End Try
        Catch ex As Exception
            ' Any exception, marshalling errors included, is turned into False.
            Return False
        End Try
    End Function
End Class
