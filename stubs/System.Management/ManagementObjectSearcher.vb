' Stand-in for the framework's System.Management, which asks Windows' WMI service: this machine has
' none. It answers only the Win32_Process queries by ProcessId that CacheMyWork makes, from /proc and
' /etc/passwd, with only the members that CacheMyWork calls.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class ManagementObjectSearcher
    Private ReadOnly queryValue As String

    Public Sub New(ByVal queryString As String)
        queryValue = queryString
    End Sub

    ''' <summary>
    ''' The Win32_Process instance of the ProcessId that the query names; none where that process doesn't run.
    ''' </summary>
    Public Function [Get]() As ManagementObjectCollection
        Dim instances As New ManagementObjectCollection
        Dim processId As String = Regex.Match(queryValue, "FROM\s+Win32_Process\s+WHERE\s+ProcessId\s*=\s*(\d+)", RegexOptions.IgnoreCase).Groups(1).Value
        If processId <> "" AndAlso Directory.Exists("/proc/" & processId) Then instances.Add(New ManagementObject("/proc/" & processId))
        Return instances
    End Function
End Class

Public Class ManagementObjectCollection
    Inherits Collections.ObjectModel.Collection(Of ManagementObject)
End Class

Public Class ManagementObject
    Private ReadOnly processFolder As String

    Friend Sub New(ByVal folder As String)
        processFolder = folder
    End Sub

    ''' <summary>
    ''' CommandLine: the arguments in /proc/&lt;pid&gt;/cmdline joined by spaces; Nothing where there are none.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            If propertyName <> "CommandLine" Then Throw New NotSupportedException(propertyName)
            Dim commandLine As String = File.ReadAllText(processFolder & "/cmdline").Replace(ChrW(0), " ").TrimEnd
            If commandLine = "" Then Return Nothing
            Return commandLine
        End Get
    End Property

    ''' <summary>
    ''' GetOwner: puts the name of the process's user, from its uid in /proc/&lt;pid&gt;/status and
    ''' /etc/passwd, into args(0), and returns 0; 8 where no user has that uid.
    ''' </summary>
    Public Function InvokeMethod(ByVal methodName As String, ByVal args() As Object) As Object
        If methodName <> "GetOwner" Then Throw New NotSupportedException(methodName)
        Dim uid As String = Regex.Match(File.ReadAllText(processFolder & "/status"), "^Uid:\s+(\d+)", RegexOptions.Multiline).Groups(1).Value
        For Each user As String() In File.ReadAllLines("/etc/passwd").Select(Function(line) line.Split(":"c))
            If user.Length > 2 AndAlso user(2) = uid Then
                args(0) = user(0)
                Return 0UI
            End If
        Next
        Return 8UI
    End Function
End Class
