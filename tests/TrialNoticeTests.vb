''' <summary>
''' Runs the built program as its own process and presses the trial notice's buttons by their window
''' names. The vendor site counts as opened once the browser program on PATH prints its address.
''' </summary>
Public Class TrialNoticeTests
    Private Const Notice As String = "Dalsafen iPod Music Backup", SiteAddress As String = "http://www.vendorsite.example"

    <Fact>
    Public Sub TheNoticeOverTheMainWindowClosesAloneOnTryIt()
        Using run As New ProgramRun
            Assert.NotEqual("", run.FindWindow(Notice))
            ' Without waiting: the main window already exists under its title while the notice is
            ' up.
            Assert.NotEqual("", run.FindWindow("iPod Music Backup", wait:=False))
            run.Click("Try it")
            ' The name is matched as a pattern, hence the escaped parentheses and dot.
            Assert.NotEqual("", run.FindWindow("1 iPod\(s\) found\."))
            Assert.Equal("", run.FindWindow(Notice, wait:=False))
            Assert.True(run.Running)
        End Using
    End Sub

    <Fact>
    Public Sub GetFullVersionAndTheLinkOpenTheVendorSite()
        Using run As New ProgramRun
            run.Click("Get Full Version")
            Assert.True(run.Prints(SiteAddress))
            ' Get Full Version leaves the notice open.
            Assert.NotEqual("", run.FindWindow(Notice, wait:=False))
        End Using
        Using run As New ProgramRun
            run.Click("Http://www.vendorsite.example")
            Assert.True(run.Prints(SiteAddress))
        End Using
    End Sub

    <Fact>
    Public Sub QuitOpensTheVendorSiteAndEndsTheProgram()
        Using run As New ProgramRun
            run.Click("Quit")
            Assert.True(run.Ends())
            Assert.True(run.Prints(SiteAddress))
        End Using
    End Sub
End Class
