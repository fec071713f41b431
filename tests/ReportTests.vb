''' <summary>
''' Checks the song reports the program posts to the service while a session runs. Reports reads
''' them back, keeping only the service's report lines for the current installation. Each test
''' starts from reset preferences that have an installation ID and drives the main window inside
''' RunProgram. It then polls with WaitUntil, because the reports reach the service after the script
''' has returned.
''' </summary>
<Collection("Program")>
Public Class ReportTests
    Public Sub New()
        ResetPreferences()
    End Sub

    <Fact>
    Public Sub PlayAndChangeReportTheirTracksInOrder()
        RunProgram(Sub(form)
                       form.txtPlayFor.Text = "2"
                       form.btnPlay.PerformClick()
                       form.btnChange.PerformClick()
                       form.btnChange.PerformClick()
                   End Sub)
        WaitUntil(Function() Reports().Length = 3)
        ' Words of "Service: report 1 of playlist <id>: ..." split on spaces: index 5 is "<id>:",
        ' and TrimEnd drops its colon.
        Dim playlist As String = Reports()(0).Split(" "c)(5).TrimEnd(":"c)
        Assert.Matches("^[0-9a-f]{32}$", playlist)
        ' duration=120 is PlayFor's two minutes in seconds; change_every=60 is the default period
        ' in seconds.
        Dim fields As String = $"of playlist {playlist}: version={Version} installation={Settings.ApplicationID:N} change_every=60 duration=120"
        ' Only the report from Play carries force_change=0; both reports from Change carry 1, with
        ' the song count rising 1, 2, 3.
        Assert.Equal({$"Service: report 1 {fields} force_change=0 song=Artist A / Album A / Track 1",
                      $"Service: report 2 {fields} force_change=1 song=Artist B / Album B / Track 2",
                      $"Service: report 3 {fields} force_change=1 song=Artist C / Album C / Track 3"}, Reports())
    End Sub

    <Fact>
    Public Sub WithNoCurrentTrackNothingIsReported()
        ' With a single track, Change leaves the player with no current track, so nothing is
        ' reported for it, and each report that arrives is the first song of its playlist.
        RunProgram(Sub(form)
                       form.btnPlay.PerformClick()
                       form.btnChange.PerformClick()
                       form.btnPlay.PerformClick()
                       form.btnChange.PerformClick()
                       form.btnPlay.PerformClick()
                   End Sub, TrackList:="Solo" & vbTab & "One" & vbTab & "Only")
        WaitUntil(Function() Reports().Length = 2)
        Assert.All(Reports(), Sub(report) Assert.StartsWith("Service: report 1 of playlist", report))
    End Sub

    <Fact>
    Public Sub AFailedPostIsDroppedAndTheNextReportStillArrives()
        RunProgram(Sub(form)
                       ' Play's report is sent while the service is down. The worker is allowed to
                       ' finish before the restart, which also clears the captured lines, so only
                       ' Change's report can arrive.
                       StopService()
                       form.btnPlay.PerformClick()
                       WaitUntil(Function() Not form.BackgroundWorker1.IsBusy)
                       StartService()
                       form.btnChange.PerformClick()
                   End Sub)
        WaitUntil(Function() Reports().Length > 0)
        Assert.EndsWith("force_change=1 song=Artist B / Album B / Track 2", Assert.Single(Reports()))
    End Sub
End Class
