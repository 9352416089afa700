' Opens the program's main window in this test process, through its default instance as the
' program's start does, from a working folder of the test's own where drive entries are made.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module MainWindow
    Public ReadOnly RepositoryRoot As String = FindRepositoryRoot()
    Public ReadOnly StandIniPod As String = Path.Combine(RepositoryRoot, "stubs", "IPOD")

    Private Function FindRepositoryRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(folder, "stubs", "IPOD"))
            folder = Path.GetDirectoryName(folder.TrimEnd("/"c))
        Loop
        Return folder
    End Function

    ''' <summary>
    ''' A new empty folder; with drive entry "E:" in it leading to iPodFolder when one is given.
    ''' </summary>
    Public Function NewWorkFolder(Optional ByVal iPodFolder As String = Nothing) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ipodtest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        If iPodFolder IsNot Nothing Then LinkDriveE(folder, iPodFolder)
        Return folder
    End Function

    Public Sub LinkDriveE(ByVal workFolder As String, ByVal iPodFolder As String)
        Process.Start("ln", "-s """ & iPodFolder & """ """ & Path.Combine(workFolder, "E:") & """").WaitForExit()
    End Sub

    ''' <summary>
    ''' A new folder named IPOD that holds only the given iTunes database.
    ''' </summary>
    Public Function NewiPodFolder(ByVal iTunesDB() As Byte) As String
        Dim folder As String = Path.Combine(NewWorkFolder(), "IPOD")
        Directory.CreateDirectory(Path.Combine(folder, "iPod_Control", "iTunes"))
        File.WriteAllBytes(Path.Combine(folder, "iPod_Control", "iTunes", "itunesdb"), iTunesDB)
        Return folder
    End Function

    ''' <summary>
    ''' The stand-in iPod's database up to, and without, the first occurrence of tag.
    ''' </summary>
    Public Function StandInDatabaseBefore(ByVal tag As String) As Byte()
        Dim db() As Byte = File.ReadAllBytes(Path.Combine(StandIniPod, "iPod_Control", "iTunes", "itunesdb"))
        Array.Resize(db, Text.Encoding.ASCII.GetString(db).IndexOf(tag))
        Return db
    End Function

    ''' <summary>
    ''' Shows the main window from workFolder and presses "Try it" on the trial notice it shows.
    ''' </summary>
    Public Function Open(ByVal workFolder As String) As iPodSmartBK1
        Environment.CurrentDirectory = workFolder
        Global.iPodMusicTransfer.My.MyProject.Forms.iPodSmartBK1 = Nothing
        Dim window As iPodSmartBK1 = Global.iPodMusicTransfer.My.MyProject.Forms.iPodSmartBK1
        Dim noticeCloser As New Timer With {.Interval = 50}
        AddHandler noticeCloser.Tick, Sub()
                                           For Each shown As Form In Application.OpenForms
                                               If TypeOf shown Is TryloginFrm Then
                                                   noticeCloser.Stop()
                                                   DirectCast(shown, TryloginFrm).Button1.PerformClick()
                                                   Exit For
                                               End If
                                           Next
                                       End Sub
        noticeCloser.Start()
        window.Show()
        noticeCloser.Dispose()
        Return window
    End Function

    ''' <summary>
    ''' Opens the main window with the stand-in iPod as E: and chooses it.
    ''' </summary>
    Public Function OpenStandIn() As iPodSmartBK1
        Dim window As iPodSmartBK1 = Open(NewWorkFolder(StandIniPod))
        window.iPodListView.Items(0).Selected = True
        Return window
    End Function

    Public Function RowTexts(ByVal item As ListViewItem) As String()
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(subItem) subItem.Text).ToArray()
    End Function

    Public Function CheckedTitles(ByVal window As iPodSmartBK1) As String()
        Return window.TrackListView.CheckedItems.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
    End Function
End Module
