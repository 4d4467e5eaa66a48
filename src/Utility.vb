' Collects the running processes into a collection keyed by process name, with each entry holding
' the process, a descriptive name and a command line read through WMI. A second collection maps
' each descriptive name back to its process name. AppInit must run first to load the display
' setting and the Explorer restore flag. BuildListOfUserProcesses then fills the list and prunes
' it. ProcessSelections turns the names the user picked into RunOnce entries.
Imports System.Management
Imports CacheMyWork.ProcessesLocal

Public Class Utility
#Region "Private Constants"
    Private Const HKCURUNONCE As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\RunOnce"
    Private Const HKCUEXPLORER As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows" & _
                    "\CurrentVersion\Explorer\Advanced"

#End Region

#Region "Internal Members"

    Friend Process As Process
    Friend ProcessesToShowUser As New Collection
    Friend ProcessLookupTable As New Collection
    Friend displayNonVisibleWindowsValue As Boolean

#End Region

    ''' <summary>
    ''' Process names passed to RemoveWellKnownProcesses as the set to prune.
    ''' </summary>
    Private ReadOnly HiddenApps() As String = {"cmd", "dwm", "ohotfix", "onenotem", "taskmgr", "wuauclt"}
    Private restoreExplorerWindowsValue As Boolean

#Region "Public Properties"
    Public ReadOnly Property DisplayNonVisibleWindows() As Boolean
        Get
            Return displayNonVisibleWindowsValue
        End Get
    End Property

    Public Property RestoreExplorerWindows() As Boolean
        Get
            Return restoreExplorerWindowsValue
        End Get
        Set(ByVal value As Boolean)
            restoreExplorerWindowsValue = value
            ' Writes 1 or 0 to the registry at once, so every assignment writes the value,
            ' including the ones in GetUserConfiguration.
            My.Computer.Registry.SetValue(HKCUEXPLORER, "PersistBrowsers", Convert.ToInt32(value))
        End Set
    End Property

#End Region

#Region "Internal Methods"
    Friend Sub AppInit()
        GetUserConfiguration()
    End Sub

    Friend Sub BuildListOfUserProcesses()
        BuildProcessesCollection()

        ' Windowless processes are pruned only when the setting is off; the other filters always
        ' run.
        If DisplayNonVisibleWindows = False Then
            RemoveProcessesWithoutWindows(ProcessesToShowUser)
        End If

        RemoveWellKnownProcesses(ProcessesToShowUser, HiddenApps)
        RemoveProcessesAlreadyAutoStarted(ProcessesToShowUser)
        RemoveProcessesNotStartedByCurrentUser(ProcessesToShowUser)
    End Sub

#End Region

#Region "Private Methods"
    Private Sub BuildProcessesCollection()
        ' The Friend Process field serves as the loop variable.
        For Each Process In Process.GetProcesses
            Dim processDetail As ProcessStructure
            Try
                processDetail.Process = Process
                processDetail.ProcessDescriptiveName = GetProcessDescriptiveName(Process)
                processDetail.ProcessName = Process.ProcessName

                Try
                    ' System and Idle are sent down the ArgumentException path so the outer
                    ' handler skips them without a WMI query.
                    If Process.ProcessName = "System" Or Process.ProcessName = "Idle" Then
                        Throw New ArgumentException("This process has no command line", Process.ToString)
                    End If
                    processDetail.ProcessCommandLine = GetProcessPropertyFromWmi(Process, "CommandLine").TrimEnd

                Catch ex As ArgumentException
                    Throw
                End Try

                ' A second process with the same name makes Add throw ArgumentException, so only
                ' the first instance is kept.
                ProcessesToShowUser.Add(processDetail, processDetail.ProcessName)
                ProcessLookupTable.Add(processDetail.ProcessName, GetProcessDescriptiveName(processDetail.Process))
            Catch ex As ArgumentException
                'System.ArgumentException: Process has exited, so the requested information is not available.
                'Just don't add this process into the collection
            Catch ex As ApplicationException
                'just move on.
            End Try
        Next
    End Sub

    Private Sub GetUserConfiguration()
        If My.Settings.DisplayInvisibleWindows = True Then
            displayNonVisibleWindowsValue = True
        Else
            displayNonVisibleWindowsValue = False
        End If

        ' A missing value reads as 0, so restoring is off unless the value is 1.
        If My.Computer.Registry.GetValue(HKCUEXPLORER, "PersistBrowsers", 0) = 1 Then
            RestoreExplorerWindows = True
        Else
            RestoreExplorerWindows = False
        End If
    End Sub
#End Region


    Friend Sub ProcessSelections(ByVal selections As Collection)
        For Each currentlySelectedChildNode In selections
            Dim displayName As String = currentlySelectedChildNode
            Dim processName As String = ProcessLookupTable(displayName)
            Dim selectedApp As ProcessStructure = ProcessesToShowUser.Item(processName)
            ' Each pick becomes a RunOnce value named after the process and holding its command
            ' line.
            My.Computer.Registry.SetValue(HKCURUNONCE, selectedApp.ProcessName, selectedApp.ProcessCommandLine)
        Next
    End Sub
 End Class
