Public Class MainForm

    Private ReadOnly cacheUtility As New Utility

    ''' <summary>
    ''' Lists the user's applications as child nodes of one root node, by descriptive name, and shows
    ''' the PersistBrowsers value that AppInit read.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cacheUtility.AppInit()
        cacheUtility.BuildListOfUserProcesses()
        RestoreExplorerWindowsCheckBox.Checked = cacheUtility.RestoreExplorerWindows

        Dim applicationsNode As System.Windows.Forms.TreeNode = ProcessesTreeView.Nodes.Add("Applications")
        For Each processDetail As ProcessStructure In cacheUtility.ProcessesToShowUser
            applicationsNode.Nodes.Add(processDetail.ProcessDescriptiveName)
        Next
        applicationsNode.Expand()
    End Sub

    Private Sub RestoreExplorerWindowsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreExplorerWindowsCheckBox.CheckedChanged
        cacheUtility.RestoreExplorerWindows = RestoreExplorerWindowsCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Writes the checked applications under RunOnce, then closes.
    ''' </summary>
    Private Sub CacheMyWorkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CacheMyWorkButton.Click
        Dim selections As New Collection
        For Each childNode As System.Windows.Forms.TreeNode In ProcessesTreeView.Nodes(0).Nodes
            If childNode.Checked Then selections.Add(childNode.Text)
        Next
        cacheUtility.ProcessSelections(selections)
        Close()
    End Sub
End Class
