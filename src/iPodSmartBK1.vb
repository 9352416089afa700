Partial Public Class iPodSmartBK1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This edition is the trial: it shows the trial notice, and CopyiPodFile stops its copies at
    ''' TrialLimitNumber.
    ''' </summary>
    Public Const TrialVersion As Boolean = True

    ''' <summary>
    ''' Filled by FindiPods in the same order as the iPodListView rows, so a selected row's index
    ''' picks its device.
    ''' </summary>
    Private iPodDevArray() As iPodDev
    Private CurrentiPod As iPodDev
    ''' <summary>
    ''' Track i of this array is row i of TrackListView, which the playlist and backup handlers rely
    ''' on when they look a track up by item.Index.
    ''' </summary>
    Private iPodFileList() As iPodFileDB
    ''' <summary>
    ''' Only the first count entries that GetiPodPlayList reports are listed, and PlayListBox index
    ''' i reads entry i.
    ''' </summary>
    Private iPodPlayLists() As iPodPlayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Starts on rule 1, so by default a file that already exists in the folder is skipped.
        RuleComboBox.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Opens the vendor's site. As with the notice's link, a failed launch is ignored.
    ''' </summary>
    Public Sub buyNow()
        On Error Resume Next
        Process.Start("http://www.vendorsite.example")
        On Error GoTo 0
    End Sub

    Private Sub iPodSmartBK1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ShowDialog blocks until the notice closes, so the device search runs only after it.
        If TrialVersion Then
            Using notice As New TryloginFrm
                notice.ShowDialog(Me)
            End Using
        End If
        FindiPods()
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        FindiPods()
    End Sub

    Private Sub FindiPods()
        Dim ipodCount As Integer = GetiPodNumber()

        iPodListView.Items.Clear()
        If ipodCount = 0 Then
            StatusLabel.Text = "No iPod was found."
            Exit Sub
        End If
        ' Sized from the count before ScaniPod fills it: with one device the array holds index 0
        ' only.
        ReDim iPodDevArray(ipodCount - 1)
        ScaniPod(iPodDevArray)
        For Each dev As iPodDev In iPodDevArray
            iPodListView.Items.Add(New ListViewItem(New String() {dev.DriveLetter, dev.DevName, CStr(dev.iTuneVer)}))
        Next
        StatusLabel.Text = ipodCount & " iPod(s) found."
    End Sub

    ''' <summary>
    ''' Reads the chosen iPod's whole database, then lists its tracks and its playlists.
    ''' </summary>
    Private Sub iPodListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles iPodListView.SelectedIndexChanged
        ' The event also fires when the selection is cleared, and then there is no index to read.
        If iPodListView.SelectedIndices.Count = 0 Then Exit Sub
        CurrentiPod = iPodDevArray(iPodListView.SelectedIndices(0))

        Dim dbPath As String = CurrentiPod.DriveLetter & iTunesDBPath
        Dim iTunesDB() As Byte
        ' The buffer is exactly the file's size, e.g. 5 bytes gives indexes 0 to 4, and the read
        ' starts at position 1 for that many bytes; CInt limits the size to the Integer range.
        ReDim iTunesDB(CInt(New Scripting.FileSystemObject().GetFile(dbPath).Size) - 1)
        ReadByteFromiTuneDB(dbPath, 1, iTunesDB.Length, iTunesDB)

        ' A false result still lists whatever tracks were read; only the status tells the user
        ' that the read stopped short.
        If GetAllMediaFileFromiPod(iPodFileList, iTunesDB) Then
            StatusLabel.Text = ""
        Else
            StatusLabel.Text = "The iTunes database was not read completely."
        End If
        TrackListView.Items.Clear()
        For Each track As iPodFileDB In iPodFileList
            TrackListView.Items.Add(New ListViewItem(New String() {track.MediaFilename, track.Artist, track.Album, _
                track.Genre, track.Composer, track.MediaFiletype, CStr(track.MediaFilesize)}))
        Next
        ' The total comes from the same array as the rows, e.g. 1200 + 1500 + 900 + 2000 gives "4
        ' tracks, 5600 bytes".
        TotalLabel.Text = iPodFileList.Length & " tracks, " & GetTotalSize(iPodFileList) & " bytes"

        PlayListBox.Items.Clear()
        ' The bound is computed once from the count that GetiPodPlayList returns; a count of 0
        ' lists nothing.
        For i As Integer = 0 To GetiPodPlayList(iTunesDB, iPodPlayLists) - 1
            PlayListBox.Items.Add(iPodPlayLists(i).PlayListName)
        Next
    End Sub

    ''' <summary>
    ''' Checks exactly the tracks whose IDs the chosen playlist holds.
    ''' </summary>
    Private Sub PlayListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayListBox.SelectedIndexChanged
        If PlayListBox.SelectedIndex < 0 Then Exit Sub
        ' The playlist's track IDs come as one space-separated string, trimmed before splitting so
        ' that an edge space adds no empty ID.
        Dim itemIDs() As String = Split(Trim(iPodPlayLists(PlayListBox.SelectedIndex).PlayListItemIndex))
        For Each item As ListViewItem In TrackListView.Items
            ' Every row is set, true or false, so checks left from before are cleared; rows match
            ' by ID, not by title, so two tracks with one title stay apart.
            item.Checked = Array.IndexOf(itemIDs, CStr(iPodFileList(item.Index).MediaFileID)) >= 0
        Next
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
            FolderTextBox.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Copies each checked track to the folder under its title. The rule's index is the CopyRule
    ''' that CopyiPodFile reads: 0 overwrites, 1 skips and 2 renames a file that already exists.
    ''' </summary>
    Private Sub BackupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupButton.Click
        Dim folder As String = FolderTextBox.Text, copied As Integer, skipped As Integer

        ResultListBox.Items.Clear()
        ' OrElse keeps Directory.Exists from running on an empty path; the check stops before any
        ' copy, so the trial counter is not touched.
        If folder = "" OrElse Not IO.Directory.Exists(folder) Then
            StatusLabel.Text = "Choose a destination folder that exists."
            Exit Sub
        End If
        For Each item As ListViewItem In TrackListView.CheckedItems
            Dim track As iPodFileDB = iPodFileList(item.Index)
            ' The source is the drive letter with a colon, e.g. "E:", plus the stored file name;
            ' the result is the written path, such as folder & "\Morning Light.mp3" with the
            ' source's extension added to the title, or "" when nothing was written.
            Dim written As String = CopyiPodFile(CurrentiPod.DriveLetter & ":", track.iPodStoreFileName, folder & "\", _
                track.MediaFilename, RuleComboBox.SelectedIndex, TrialVersion)
            ' An empty result covers every way a copy is refused: the skip rule, a missing source
            ' file or the trial limit.
            If written = "" Then
                skipped += 1
                ResultListBox.Items.Add("Skipped: " & track.MediaFilename)
            Else
                copied += 1
                ResultListBox.Items.Add(written)
            End If
        Next
        StatusLabel.Text = copied & " copied, " & skipped & " skipped."
    End Sub
End Class
