<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents ProcessesTreeView As System.Windows.Forms.TreeView
    Friend WithEvents RestoreExplorerWindowsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CacheMyWorkButton As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ProcessesTreeView = New System.Windows.Forms.TreeView
        Me.RestoreExplorerWindowsCheckBox = New System.Windows.Forms.CheckBox
        Me.CacheMyWorkButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ProcessesTreeView
        '
        Me.ProcessesTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProcessesTreeView.CheckBoxes = True
        Me.ProcessesTreeView.Location = New System.Drawing.Point(12, 12)
        Me.ProcessesTreeView.Name = "ProcessesTreeView"
        Me.ProcessesTreeView.Size = New System.Drawing.Size(360, 330)
        Me.ProcessesTreeView.TabIndex = 0
        '
        'RestoreExplorerWindowsCheckBox
        '
        Me.RestoreExplorerWindowsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RestoreExplorerWindowsCheckBox.AutoSize = True
        Me.RestoreExplorerWindowsCheckBox.Location = New System.Drawing.Point(12, 354)
        Me.RestoreExplorerWindowsCheckBox.Name = "RestoreExplorerWindowsCheckBox"
        Me.RestoreExplorerWindowsCheckBox.TabIndex = 1
        Me.RestoreExplorerWindowsCheckBox.Text = "Restore Explorer windows"
        '
        'CacheMyWorkButton
        '
        Me.CacheMyWorkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CacheMyWorkButton.Location = New System.Drawing.Point(262, 350)
        Me.CacheMyWorkButton.Name = "CacheMyWorkButton"
        Me.CacheMyWorkButton.Size = New System.Drawing.Size(110, 23)
        Me.CacheMyWorkButton.TabIndex = 2
        Me.CacheMyWorkButton.Text = "Cache My Work"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 385)
        Me.Controls.Add(Me.ProcessesTreeView)
        Me.Controls.Add(Me.RestoreExplorerWindowsCheckBox)
        Me.Controls.Add(Me.CacheMyWorkButton)
        Me.Name = "MainForm"
        Me.Text = "CacheMyWork"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
