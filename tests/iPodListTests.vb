''' <summary>
''' Checks the device list and the track list of an opened main window. A linked E: entry is found
''' at start or after Refresh, choosing it fills the tracks and the total, and a damaged database
''' shows the incomplete-read message.
''' </summary>
Public Class iPodListTests
    <Fact>
    Public Sub ListsTheStandIniPod()
        Using window As iPodSmartBK1 = MainWindow.Open(NewWorkFolder(StandIniPod))
            Assert.Equal(1, window.iPodListView.Items.Count)
            ' The columns are the drive letter, the name of the folder that E: leads to, and the
            ' version.
            Assert.Equal({"E", "IPOD", "19"}, RowTexts(window.iPodListView.Items(0)))
        End Using
    End Sub

    <Fact>
    Public Sub SaysNoiPodWasFoundUntilRefreshFindsOne()
        Dim workFolder As String = NewWorkFolder()
        Using window As iPodSmartBK1 = MainWindow.Open(workFolder)
            Assert.Equal("No iPod was found.", window.StatusLabel.Text)
            Assert.Equal(0, window.iPodListView.Items.Count)

            ' The entry appears only after the window has opened, so the row can come only from
            ' Refresh.
            LinkDriveE(workFolder, StandIniPod)
            window.RefreshButton.PerformClick()
            Assert.Equal({"E", "IPOD", "19"}, RowTexts(window.iPodListView.Items(0)))
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingTheiPodListsItsTracksWithTheirFieldsAndTotal()
        Using window As iPodSmartBK1 = OpenStandIn()
            Dim rows As New List(Of String())
            For Each item As ListViewItem In window.TrackListView.Items
                rows.Add(RowTexts(item))
            Next
            ' Rows keep database order, and two tracks may share a title.
            Assert.Equal({ _
                New String() {"Morning Light", "Ana Vale", "First Songs", "Pop", "Ana Vale", "MPEG audio file", "1200"}, _
                New String() {"Morning Light", "The Reeds", "Covers", "Folk", "Ana Vale", "MPEG audio file", "1500"}, _
                New String() {"Why  Yes No   Maybe", "Bo Lind", "Questions", "Rock", "Bo Lind", "AAC audio file", "900"}, _
                New String() {"Harbor Talk 1", "Harbor Radio", "Harbor Talk", "Podcast", "Kai Moss", "MPEG audio file", "2000"}}, rows)
            ' 1200 + 1500 + 900 + 2000 bytes.
            Assert.Equal("4 tracks, 5600 bytes", window.TotalLabel.Text)
            Assert.Equal("", window.StatusLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaysWhenTheDatabaseWasNotReadCompletely()
        ' The database ends before its first "mhit".
        Dim noTracks() As Byte = StandInDatabaseBefore("mhit")
        noTracks(Text.Encoding.ASCII.GetString(noTracks).IndexOf("mhlt") + 8) = 0 ' the track count
        Using window As iPodSmartBK1 = MainWindow.Open(NewWorkFolder(NewiPodFolder(noTracks)))
            window.iPodListView.Items(0).Selected = True
            ' The read stops short, so the status says so and no rows appear.
            Assert.Equal("The iTunes database was not read completely.", window.StatusLabel.Text)
            Assert.Equal(0, window.TrackListView.Items.Count)
        End Using
    End Sub
End Class
