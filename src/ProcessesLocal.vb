Imports System.Management

''' <summary>
''' The entries of Utility's process list, what WMI tells of each process, and the filters that
''' BuildListOfUserProcesses applies to the list. The lists are keyed Collections of ProcessStructure.
''' </summary>
Module ProcessesLocal
    Private Const RUNSUBKEY As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    Friend Structure ProcessStructure
        Public Process As Process
        Public ProcessDescriptiveName As String
        Public ProcessName As String
        Public ProcessCommandLine As String
    End Structure

    ''' <summary>
    ''' The file description of the process's main module, else the process name.
    ''' </summary>
    Friend Function GetProcessDescriptiveName(ByVal process As Process) As String
        Try
            Dim description As String = process.MainModule.FileVersionInfo.FileDescription
            If description <> "" Then Return description
        Catch ex As Exception
            ' The module of another user's process, or of one that has exited, can't be read.
        End Try
        Return process.ProcessName
    End Function

    ''' <summary>
    ''' The named property of the process's Win32_Process instance. Throws ApplicationException where
    ''' WMI gives no value, so that the caller drops the process.
    ''' </summary>
    Friend Function GetProcessPropertyFromWmi(ByVal process As Process, ByVal propertyName As String) As String
        For Each win32Process As ManagementObject In GetWin32Process(process)
            Dim value As Object = win32Process(propertyName)
            If value IsNot Nothing Then Return value.ToString
        Next
        Throw New ApplicationException("WMI has no " & propertyName & " for process " & process.Id)
    End Function

    Friend Sub RemoveProcessesWithoutWindows(ByVal processes As Collection)
        RemoveProcesses(processes, Function(entry) entry.Process.MainWindowHandle = IntPtr.Zero)
    End Sub

    Friend Sub RemoveWellKnownProcesses(ByVal processes As Collection, ByVal names() As String)
        RemoveProcesses(processes, Function(entry) names.Contains(entry.ProcessName, StringComparer.OrdinalIgnoreCase))
    End Sub

    ''' <summary>
    ''' Removes the processes whose command line already stands under a Run key of the user or the machine.
    ''' </summary>
    Friend Sub RemoveProcessesAlreadyAutoStarted(ByVal processes As Collection)
        Dim autoStarted As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each hive As Microsoft.Win32.RegistryKey In {My.Computer.Registry.CurrentUser, My.Computer.Registry.LocalMachine}
            Dim runKey As Microsoft.Win32.RegistryKey = hive.OpenSubKey(RUNSUBKEY)
            If runKey IsNot Nothing Then
                For Each valueName As String In runKey.GetValueNames
                    autoStarted.Add(runKey.GetValue(valueName))
                Next
            End If
        Next
        RemoveProcesses(processes, Function(entry) autoStarted.Contains(entry.ProcessCommandLine))
    End Sub

    Friend Sub RemoveProcessesNotStartedByCurrentUser(ByVal processes As Collection)
        RemoveProcesses(processes, Function(entry) GetProcessOwner(entry.Process) <> Environment.UserName)
    End Sub

    Private Function GetWin32Process(ByVal process As Process) As ManagementObjectCollection
        Return New ManagementObjectSearcher("SELECT * FROM Win32_Process WHERE ProcessId = " & process.Id).Get
    End Function

    Private Function GetProcessOwner(ByVal process As Process) As String
        For Each win32Process As ManagementObject In GetWin32Process(process)
            Dim ownerArguments() As Object = {Nothing, Nothing}
            If win32Process.InvokeMethod("GetOwner", ownerArguments) = 0 Then Return ownerArguments(0)
        Next
        Return Nothing
    End Function

    Private Sub RemoveProcesses(ByVal processes As Collection, ByVal isRemoved As Func(Of ProcessStructure, Boolean))
        For index As Integer = processes.Count To 1 Step -1
            If isRemoved(processes(index)) Then processes.Remove(index)
        Next
    End Sub
End Module
