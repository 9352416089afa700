''' <summary>
''' Checks the playlist box and how choosing a playlist sets the track checks, using the device
''' folder and a database cut before its first "mhlp".
''' </summary>
Public Class PlayListTests
    <Fact>
    Public Sub ListsThePlaylistsAndThePodcastListKeepsOnlyItsEpisodes()
        Using window As iPodSmartBK1 = OpenStandIn()
            ' The device's own list comes first, under the device's name.
            Assert.Equal({"IPOD", "Favourites", "Podcasts"}, window.PlayListBox.Items.Cast(Of String)().ToArray())
            window.PlayListBox.SelectedIndex = 2
            Assert.Equal({"Harbor Talk 1"}, CheckedTitles(window))
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAPlaylistChecksExactlyItsTracks()
        Using window As iPodSmartBK1 = OpenStandIn()
            For Each item As ListViewItem In window.TrackListView.Items
                item.Checked = True
            Next
            window.PlayListBox.SelectedIndex = 1
            Assert.Equal({"Morning Light", "Why  Yes No   Maybe"}, CheckedTitles(window))
            ' Row 1 has the same title as row 0 but a different ID, so it stays unchecked.
            Assert.False(window.TrackListView.Items(1).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ADatabaseWithoutPlaylistsGivesItsTracksAndNoPlaylists()
        ' Cutting the database before "mhlp" leaves its tracks and no playlists, and the read
        ' still counts as complete.
        Using window As iPodSmartBK1 = MainWindow.Open(NewWorkFolder(NewiPodFolder(StandInDatabaseBefore("mhlp"))))
            window.iPodListView.Items(0).Selected = True
            Assert.Equal(4, window.TrackListView.Items.Count)
            Assert.Equal(0, window.PlayListBox.Items.Count)
            Assert.Equal("", window.StatusLabel.Text)
        End Using
    End Sub
End Class
