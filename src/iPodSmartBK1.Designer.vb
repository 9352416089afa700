Partial Public Class iPodSmartBK1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents iPodListView As System.Windows.Forms.ListView
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents PlayListBox As System.Windows.Forms.ListBox
    Friend WithEvents TrackListView As System.Windows.Forms.ListView
    Friend WithEvents TotalLabel As System.Windows.Forms.Label
    Friend WithEvents FolderLabel As System.Windows.Forms.Label
    Friend WithEvents FolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents RuleComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BackupButton As System.Windows.Forms.Button
    Friend WithEvents ResultListBox As System.Windows.Forms.ListBox
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.iPodListView = New System.Windows.Forms.ListView
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.PlayListBox = New System.Windows.Forms.ListBox
        Me.TrackListView = New System.Windows.Forms.ListView
        Me.TotalLabel = New System.Windows.Forms.Label
        Me.FolderLabel = New System.Windows.Forms.Label
        Me.FolderTextBox = New System.Windows.Forms.TextBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.RuleComboBox = New System.Windows.Forms.ComboBox
        Me.BackupButton = New System.Windows.Forms.Button
        Me.ResultListBox = New System.Windows.Forms.ListBox
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'iPodListView
        '
        Me.iPodListView.Columns.Add("Drive", 60)
        Me.iPodListView.Columns.Add("Name", 180)
        Me.iPodListView.Columns.Add("Version", 80)
        Me.iPodListView.FullRowSelect = True
        Me.iPodListView.HideSelection = False
        Me.iPodListView.Location = New System.Drawing.Point(12, 12)
        Me.iPodListView.MultiSelect = False
        Me.iPodListView.Name = "iPodListView"
        Me.iPodListView.Size = New System.Drawing.Size(360, 100)
        Me.iPodListView.TabIndex = 0
        Me.iPodListView.View = System.Windows.Forms.View.Details
        '
        'RefreshButton
        '
        Me.RefreshButton.Location = New System.Drawing.Point(380, 12)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(88, 24)
        Me.RefreshButton.TabIndex = 1
        Me.RefreshButton.Text = "Refresh"
        '
        'PlayListBox
        '
        Me.PlayListBox.Location = New System.Drawing.Point(480, 12)
        Me.PlayListBox.Name = "PlayListBox"
        Me.PlayListBox.Size = New System.Drawing.Size(268, 100)
        Me.PlayListBox.TabIndex = 2
        '
        'TrackListView
        '
        Me.TrackListView.CheckBoxes = True
        Me.TrackListView.Columns.Add("Title", 160)
        Me.TrackListView.Columns.Add("Artist", 110)
        Me.TrackListView.Columns.Add("Album", 110)
        Me.TrackListView.Columns.Add("Genre", 70)
        Me.TrackListView.Columns.Add("Composer", 100)
        Me.TrackListView.Columns.Add("Type", 100)
        Me.TrackListView.Columns.Add("Size", 70)
        Me.TrackListView.FullRowSelect = True
        Me.TrackListView.Location = New System.Drawing.Point(12, 120)
        Me.TrackListView.Name = "TrackListView"
        Me.TrackListView.Size = New System.Drawing.Size(736, 260)
        Me.TrackListView.TabIndex = 3
        Me.TrackListView.View = System.Windows.Forms.View.Details
        '
        'TotalLabel
        '
        Me.TotalLabel.Location = New System.Drawing.Point(12, 386)
        Me.TotalLabel.Name = "TotalLabel"
        Me.TotalLabel.Size = New System.Drawing.Size(736, 20)
        Me.TotalLabel.TabIndex = 4
        '
        'FolderLabel
        '
        Me.FolderLabel.Location = New System.Drawing.Point(12, 415)
        Me.FolderLabel.Name = "FolderLabel"
        Me.FolderLabel.Size = New System.Drawing.Size(76, 20)
        Me.FolderLabel.TabIndex = 5
        Me.FolderLabel.Text = "Backup to:"
        '
        'FolderTextBox
        '
        Me.FolderTextBox.Location = New System.Drawing.Point(90, 412)
        Me.FolderTextBox.Name = "FolderTextBox"
        Me.FolderTextBox.Size = New System.Drawing.Size(400, 20)
        Me.FolderTextBox.TabIndex = 6
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(496, 411)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(88, 24)
        Me.BrowseButton.TabIndex = 7
        Me.BrowseButton.Text = "Browse..."
        '
        'RuleComboBox
        '
        Me.RuleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RuleComboBox.Items.AddRange(New Object() {"Overwrite", "Skip", "Rename"})
        Me.RuleComboBox.Location = New System.Drawing.Point(590, 412)
        Me.RuleComboBox.Name = "RuleComboBox"
        Me.RuleComboBox.Size = New System.Drawing.Size(90, 21)
        Me.RuleComboBox.TabIndex = 8
        '
        'BackupButton
        '
        Me.BackupButton.Location = New System.Drawing.Point(686, 411)
        Me.BackupButton.Name = "BackupButton"
        Me.BackupButton.Size = New System.Drawing.Size(62, 24)
        Me.BackupButton.TabIndex = 9
        Me.BackupButton.Text = "Backup"
        '
        'ResultListBox
        '
        Me.ResultListBox.HorizontalScrollbar = True
        Me.ResultListBox.Location = New System.Drawing.Point(12, 442)
        Me.ResultListBox.Name = "ResultListBox"
        Me.ResultListBox.Size = New System.Drawing.Size(736, 82)
        Me.ResultListBox.TabIndex = 10
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(12, 530)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(736, 20)
        Me.StatusLabel.TabIndex = 11
        '
        'iPodSmartBK1
        '
        Me.ClientSize = New System.Drawing.Size(760, 556)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ResultListBox)
        Me.Controls.Add(Me.BackupButton)
        Me.Controls.Add(Me.RuleComboBox)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.FolderTextBox)
        Me.Controls.Add(Me.FolderLabel)
        Me.Controls.Add(Me.TotalLabel)
        Me.Controls.Add(Me.TrackListView)
        Me.Controls.Add(Me.PlayListBox)
        Me.Controls.Add(Me.RefreshButton)
        Me.Controls.Add(Me.iPodListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "iPodSmartBK1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "iPod Music Backup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
