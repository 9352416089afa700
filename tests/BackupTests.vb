''' <summary>
''' Drives the backup button on an opened main window: BackUp enters a folder and a rule, clicks,
''' and returns the status line, and each test then checks the folder's files, the result list and
''' the trial counter. Every test starts from a counter of 0 in one registry folder, and copies are
''' compared byte for byte with the device's own music files.
''' </summary>
Public Class BackupTests
    ''' <summary>
    ''' Shared, so it is one folder for the whole run; the constructor resets the counter inside it
    ''' rather than making a new one.
    ''' </summary>
    Private Shared ReadOnly RegistryStore As String = NewWorkFolder()
    Private ReadOnly StandInTrack As Byte() = File.ReadAllBytes(Path.Combine(StandIniPod, "iPod_Control", "Music", "F00", "AAAA.mp3"))

    ''' <summary>
    ''' Keeps the trial counter in a registry store of the tests' own, starting each test at 0.
    ''' </summary>
    Public Sub New()
        ' Set before PutTrialNum so that the counter's write goes to RegistryStore and not to the
        ' user's registry.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", RegistryStore)
        PutTrialNum(TrialRegKeyStr, TrialSubKey, 0)
    End Sub

    Private Shared Function BackUp(ByVal window As iPodSmartBK1, ByVal folder As String, ByVal rule As Integer) As String
        window.FolderTextBox.Text = folder
        window.RuleComboBox.SelectedIndex = rule
        ' PerformClick runs the handler at once, so the status is final when it is read.
        window.BackupButton.PerformClick()
        Return window.StatusLabel.Text
    End Function

    <Fact>
    Public Sub CopiesTheCheckedTracksUnderTheirTitles()
        Dim folder As String = NewWorkFolder()
        Using window As iPodSmartBK1 = OpenStandIn()
            window.TrackListView.Items(0).Checked = True
            window.TrackListView.Items(2).Checked = True
            Assert.Equal("2 copied, 0 skipped.", BackUp(window, folder, 1))
            Assert.Equal(folder & "\Morning Light.mp3", window.ResultListBox.Items(0))
        End Using
        ' Sorted so the check does not depend on directory order; the title's runs of spaces carry
        ' over into the file name.
        Assert.Equal({"Morning Light.mp3", "Why  Yes No   Maybe.m4a"}, Directory.GetFiles(folder).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name).ToArray())
        Assert.Equal(StandInTrack, File.ReadAllBytes(Path.Combine(folder, "Morning Light.mp3")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(StandIniPod, "iPod_Control", "Music", "F01", "CCCC.m4a")), _
                     File.ReadAllBytes(Path.Combine(folder, "Why  Yes No   Maybe.m4a")))
    End Sub

    <Fact>
    Public Sub ATrackWhoseFileIsMissingIsNotCountedAsCopied()
        ' The device folder holds only the database, so the first track's music file does not
        ' exist.
        Dim folder As String = NewWorkFolder(), iPodFolder As String = NewiPodFolder(File.ReadAllBytes(Path.Combine(StandIniPod, "iPod_Control", "iTunes", "itunesdb")))
        Using window As iPodSmartBK1 = MainWindow.Open(NewWorkFolder(iPodFolder))
            window.iPodListView.Items(0).Selected = True
            window.TrackListView.Items(0).Checked = True
            Assert.Equal("0 copied, 1 skipped.", BackUp(window, folder, 1))
            Assert.Equal("Skipped: Morning Light", window.ResultListBox.Items(0))
        End Using
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub SkipsOverwritesOrRenamesAFileThatExists()
        Dim folder As String = NewWorkFolder(), existing As String = Path.Combine(folder, "Morning Light.mp3")
        File.WriteAllText(existing, "older")
        Using window As iPodSmartBK1 = OpenStandIn()
            window.TrackListView.Items(0).Checked = True

            ' One window is used three times: skip keeps the old text, overwrite puts the track's
            ' bytes in, and rename writes a second file.
            Assert.Equal("0 copied, 1 skipped.", BackUp(window, folder, 1))
            Assert.Equal("Skipped: Morning Light", window.ResultListBox.Items(0))
            Assert.Equal("older", File.ReadAllText(existing))

            Assert.Equal("1 copied, 0 skipped.", BackUp(window, folder, 0))
            Assert.Equal(StandInTrack, File.ReadAllBytes(existing))

            Assert.Equal("1 copied, 0 skipped.", BackUp(window, folder, 2))
            ' The reported path uses backslashes, which are turned into slashes so the file can be
            ' opened here.
            Dim renamed As String = Replace(CStr(window.ResultListBox.Items(0)), "\", "/")
            Assert.Matches("/Morning Light_[0-9]+\.mp3$", renamed)
            Assert.Equal(StandInTrack, File.ReadAllBytes(renamed))
            Assert.Equal(2, Directory.GetFiles(folder).Length)
        End Using
    End Sub

    <Fact>
    Public Sub TheTrialCounterAt19LetsOneMoreCopyThrough()
        Dim folder As String = NewWorkFolder()
        PutTrialNum(TrialRegKeyStr, TrialSubKey, 19)
        Using window As iPodSmartBK1 = OpenStandIn()
            window.TrackListView.Items(0).Checked = True
            window.TrackListView.Items(2).Checked = True
            ' With the counter at 19 the first track is copied and the second refused, yet the
            ' counter rises by one for each, ending at 21.
            Assert.Equal("1 copied, 1 skipped.", BackUp(window, folder, 1))
            Assert.Equal("Skipped: Why  Yes No   Maybe", window.ResultListBox.Items(1))
        End Using
        Assert.Equal({Path.Combine(folder, "Morning Light.mp3")}, Directory.GetFiles(folder))
        Assert.Equal(21, GetTrialNum(TrialRegKeyStr, TrialSubKey))
    End Sub

    <Fact>
    Public Sub CopiesNothingWithoutAFolderThatExists()
        Using window As iPodSmartBK1 = OpenStandIn()
            window.TrackListView.Items(0).Checked = True
            For Each folder As String In {"", Path.Combine(NewWorkFolder(), "missing")}
                ' Both an empty folder and one that does not exist stop the backup before any
                ' track.
                Assert.Equal("Choose a destination folder that exists.", BackUp(window, folder, 1))
                Assert.Equal(0, window.ResultListBox.Items.Count)
            Next
        End Using
        Assert.Equal(0, GetTrialNum(TrialRegKeyStr, TrialSubKey))
    End Sub
End Class
