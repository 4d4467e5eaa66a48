Imports CacheMyWork
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' What the program does, through its own forms and Utility. Each test kills the processes it starts and
''' deletes the registry values it writes.
''' </summary>
Public Class CacheMyWorkTests
    Implements IDisposable

    Private Const RUNONCEKEY As String = "Software\Microsoft\Windows\CurrentVersion\RunOnce"
    Private Const RUNKEY As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    Private Const EXPLORERKEY As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced"
    ''' <summary>
    ''' Holds every process StartSleep starts, so that Dispose can kill them after each test.
    ''' </summary>
    Private ReadOnly startedProcesses As New List(Of Process)

    ''' <summary>
    ''' Starts a copy of sleep named name, so that its process name is name.
    ''' </summary>
    Private Function StartSleep(ByVal name As String) As Process
        ' The copy takes the given name, so its process name is that name; a copy left by an
        ' earlier test is reused rather than copied again.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath, name)
        If Not IO.File.Exists(path) Then IO.File.Copy("/bin/sleep", path)
        ' The argument 300 keeps sleep running for five minutes, far longer than any test, and
        ' Dispose kills it before then.
        startedProcesses.Add(Process.Start(New ProcessStartInfo(path, "300") With {.UseShellExecute = False}))
        ' Lets the copy exec before its command line is read.
        Threading.Thread.Sleep(200)
        ' This is the process just added above.
        Return startedProcesses.Last
    End Function

    Private Function ListProcesses(ByVal displayInvisibleWindows As Boolean) As Collection
        ' The setting is written before AppInit and BuildListOfUserProcesses run, so the list is
        ' built under the chosen value.
        Global.CacheMyWork.My.MySettings.Default("DisplayInvisibleWindows") = displayInvisibleWindows
        Dim processList As New Utility
        processList.AppInit()
        processList.BuildListOfUserProcesses()
        ' The tests look up entries in this keyed collection by process name, as in
        ' ListProcesses(True)("cmwlisted").
        Return processList.ProcessesToShowUser
    End Function

    ''' <summary>
    ''' xUnit calls this after each test. DeleteValue with False does not throw where a test never
    ''' wrote the value, and CreateSubKey opens the key or creates it if it is missing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        startedProcesses.ForEach(Sub(started) started.Kill())
        Global.CacheMyWork.My.MySettings.Default("DisplayInvisibleWindows") = False
        Registry.CurrentUser.CreateSubKey(RUNONCEKEY).DeleteValue("cmwfirst", False)
        Registry.CurrentUser.CreateSubKey(RUNONCEKEY).DeleteValue("cmwsecond", False)
        Registry.CurrentUser.CreateSubKey(RUNKEY).DeleteValue("cmwautostarted", False)
        Registry.CurrentUser.CreateSubKey(EXPLORERKEY).DeleteValue("PersistBrowsers", False)
    End Sub

    <Fact>
    Public Sub SplashScreenShowsTitleVersionAndCopyright()
        Using splash As New SplashScreenCacheMyWork
            splash.Show()
            Dim version As Version = GetType(Utility).Assembly.GetName.Version
            Assert.Equal("CacheMyWork", splash.ApplicationTitle.Text)
            Assert.Equal("Version " & version.Major & "." & version.Minor, splash.Version.Text)
            Assert.Equal("Copyright © 2026", splash.Copyright.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListedProcessHasItsCommandLineAndDescriptiveName()
        Dim listed As Process = StartSleep("cmwlisted")
        Dim entry As ProcessStructure = ListProcesses(True)("cmwlisted")
        Assert.Equal(listed.StartInfo.FileName & " 300", entry.ProcessCommandLine)
        ' The expected value is the process name, which is the fallback GetProcessDescriptiveName
        ' returns when it reads no file description.
        Assert.Equal("cmwlisted", entry.ProcessDescriptiveName)
    End Sub

    <Fact>
    Public Sub ListDropsHiddenAppsAutoStartedAndThoseWithoutCommandLine()
        StartSleep("taskmgr")
        ' The Run value holds exactly the copy's command line, so
        ' RemoveProcessesAlreadyAutoStarted finds it in its case-insensitive set and drops the
        ' process.
        Registry.CurrentUser.CreateSubKey(RUNKEY).SetValue("cmwautostarted", StartSleep("cmwautostarted").StartInfo.FileName & " 300")
        Dim listed As Collection = ListProcesses(True)
        Assert.False(listed.Contains("taskmgr"))
        Assert.False(listed.Contains("cmwautostarted"))

        ' Once true has exited, its /proc folder is gone, so the query finds no instance and
        ' GetProcessPropertyFromWmi throws.
        Dim exited As Process = Process.Start(New ProcessStartInfo("true") With {.UseShellExecute = False})
        exited.WaitForExit()
        Assert.Throws(Of ApplicationException)(Function() GetProcessPropertyFromWmi(exited, "CommandLine"))
    End Sub

    <Fact>
    Public Sub WindowlessProcessIsNotListedWhenDisplayInvisibleWindowsIsFalse()
        StartSleep("cmwlisted")
        ' sleep has no main window, so its MainWindowHandle is zero and the process is filtered
        ' out.
        Assert.False(ListProcesses(False).Contains("cmwlisted"))
    End Sub

    <Fact>
    Public Sub CacheMyWorkWritesTheCheckedApplicationsUnderRunOnce()
        Dim commandLines As String() = {"cmwfirst", "cmwsecond", "cmwthird"}.Select(Function(name) StartSleep(name).StartInfo.FileName & " 300").ToArray
        ' Set to True so that the windowless sleep copies appear in the form's tree.
        Global.CacheMyWork.My.MySettings.Default("DisplayInvisibleWindows") = True
        Using form As New MainForm
            form.Show()
            For Each node As Windows.Forms.TreeNode In form.ProcessesTreeView.Nodes(0).Nodes
                ' cmwthird stays unchecked, which shows that only checked nodes are written.
                node.Checked = node.Text = "cmwfirst" OrElse node.Text = "cmwsecond"
            Next
            ' The click handler writes the selections and closes the form.
            form.CacheMyWorkButton.PerformClick()
        End Using
        Dim runOnce As RegistryKey = Registry.CurrentUser.OpenSubKey(RUNONCEKEY)
        Assert.Equal(commandLines(0), runOnce.GetValue("cmwfirst"))
        Assert.Equal(commandLines(1), runOnce.GetValue("cmwsecond"))
        Assert.Null(runOnce.GetValue("cmwthird"))
    End Sub

    <Fact>
    Public Sub RestoreExplorerWindowsCheckBoxWritesPersistBrowsers()
        ' The test expects a stored 5 to show as an unchecked box and to read back as 0 once the
        ' form has loaded.
        Registry.CurrentUser.CreateSubKey(EXPLORERKEY).SetValue("PersistBrowsers", 5)
        Using form As New MainForm
            form.Show()
            Assert.False(form.RestoreExplorerWindowsCheckBox.Checked)
            Assert.Equal(0, Registry.CurrentUser.OpenSubKey(EXPLORERKEY).GetValue("PersistBrowsers"))
            form.RestoreExplorerWindowsCheckBox.Checked = True
            Assert.Equal(1, Registry.CurrentUser.OpenSubKey(EXPLORERKEY).GetValue("PersistBrowsers"))
            form.RestoreExplorerWindowsCheckBox.Checked = False
            Assert.Equal(0, Registry.CurrentUser.OpenSubKey(EXPLORERKEY).GetValue("PersistBrowsers"))
        End Using
    End Sub
End Class
