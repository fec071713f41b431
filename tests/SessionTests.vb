''' <summary>
''' Drives the main window's session controls and checks their effect on the player, on the buttons
''' and labels, on the countdown and on the saved preferences. Each test resets the preferences and
''' runs a script through RunProgram. Said reads back the player's printed commands, and Errors
''' holds the texts of the dismissed error dialogs. Tick raises the window Timer's tick directly, so
''' each call stands for one second without any waiting.
''' </summary>
<Collection("Program")>
Public Class SessionTests
    Public Sub New()
        ResetPreferences()
    End Sub

    <Fact>
    Public Sub PlayChecksBothNumbersThenStartsTheSessionAndSavesThePreferences()
        RunProgram(Sub(form)
                       ' PlayFor is checked first. ChangeEvery must then parse as a number and be
                       ' at least 1, so 0.4 fails the lower bound, and none of the three refused
                       ' clicks reaches the player.
                       form.txtPlayFor.Text = "abc"
                       form.btnPlay.PerformClick()
                       form.txtPlayFor.Text = "2"
                       form.txtChangeEvery.Text = "abc"
                       form.btnPlay.PerformClick()
                       form.txtChangeEvery.Text = "0.4"
                       form.btnPlay.PerformClick()
                       Assert.Equal({"Play for period must be a number", "Interval period must be a number", "Interval period must be at least 1"}, Errors)
                       Assert.Empty(Said())
                       Assert.Equal("Play", form.btnPlay.Text)
                       form.txtChangeEvery.Text = "1"
                       ' The menu item starts the session as the button does; with PlayFor 2 the
                       ' status shows the session's 2:00.
                       form.PlayToolStripMenuItem.PerformClick()
                       Assert.Equal({"iTunes: Play -> playing #1 Artist A / Album A / Track 1"}, Said())
                       Assert.Equal({"Pause", "Pause", "Change", "2:00"}, {form.btnPlay.Text, form.PlayToolStripMenuItem.Text, form.btnChange.Text, form.lblStatus.Text})
                       Assert.True(form.btnChange.Enabled AndAlso form.Timer.Enabled)
                       Assert.False(form.txtPlayFor.Enabled OrElse form.txtChangeEvery.Enabled)
                   End Sub)
        ' Reload rereads what the run saved when its thread's application shut down, which shows
        ' that Play stored both texts.
        Settings.Reload()
        Assert.Equal({"2", "1"}, {Settings.PlayFor, Settings.ChangeEvery})
    End Sub

    <Fact>
    Public Sub PauseHoldsTheCountdownAndResumePlaysOnFromTheSameSecond()
        RunProgram(Sub(form)
                       ' Five ticks, then a pause, then a resume and one more tick give 59:54:
                       ' 60:00 less six ticks, so no time passed while paused.
                       form.btnPlay.PerformClick()
                       Tick(form, 5)
                       form.btnPlay.PerformClick()
                       Assert.Equal("iTunes: Pause -> paused #1 Artist A / Album A / Track 1", Said().Last())
                       Assert.False(form.Timer.Enabled)
                       Assert.Equal({"Resume", "Reset", "Reset"}, {form.btnPlay.Text, form.btnChange.Text, form.ChangeToolStripMenuItem.Text})
                       ' The promotion link shows one text while paused and another while playing.
                       Assert.Equal("taking a break? visit My ÜberHour online", form.lnkPromo.Text)
                       form.btnPlay.PerformClick()
                       Assert.Equal("iTunes: Play -> playing #1 Artist A / Album A / Track 1", Said().Last())
                       Assert.True(form.Timer.Enabled)
                       Assert.Equal({"Pause", "Change"}, {form.btnPlay.Text, form.btnChange.Text})
                       Assert.Equal("share ÜberHour playlist with your friends", form.lnkPromo.Text)
                       Tick(form)
                       Assert.Equal("59:54", form.lblStatus.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ChangeMovesToTheNextTrackAndResetEndsThePausedSession()
        RunProgram(Sub(form)
                       form.btnPlay.PerformClick()
                       ' While paused, Change becomes Reset, which stops the player and returns
                       ' the window to its first state.
                       form.ChangeToolStripMenuItem.PerformClick()
                       Assert.Equal("iTunes: NextTrack -> playing #2 Artist B / Album B / Track 2", Said().Last())
                       form.btnPlay.PerformClick()
                       form.btnChange.PerformClick()
                       Assert.Equal("iTunes: Stop -> stopped, no track", Said().Last())
                       AssertFirstState(form)
                       Assert.Equal("share ÜberHour playlist with your friends", form.lnkPromo.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub CountdownChangesTheTrackEveryPeriodAndStopsAtPlayFor()
        RunProgram(Sub(form)
                       ' The period defaults to 60 seconds. Tick 1 shows 1:59 with the progress
                       ' bar at 1, tick 60 brings NextTrack, and tick 120 ends PlayFor's two
                       ' minutes with Stop, not with another NextTrack.
                       form.txtPlayFor.Text = "2"
                       form.btnPlay.PerformClick()
                       Tick(form)
                       Assert.Equal({"1:59", "1"}, {form.lblStatus.Text, CStr(form.ProgressBar.Value)})
                       Tick(form, 58)
                       Assert.Single(Said())
                       Tick(form)
                       Assert.Equal("iTunes: NextTrack -> playing #2 Artist B / Album B / Track 2", Said().Last())
                       Tick(form, 60)
                       Assert.Equal({"Play", "NextTrack", "Stop"}, Said().Select(Function(line) line.Split(" "c)(1)))
                       AssertFirstState(form)
                   End Sub)
    End Sub

    <Fact>
    Public Sub StatusLabelTogglesSessionAndPeriodTimeAndTheChoiceIsKept()
        RunProgram(Sub(form)
                       ' Clicks on the status label switch between session time left (StatusView
                       ' 0) and period time left (StatusView 1); before Play the period view reads
                       ' 0:00.
                       Raise(form.lblStatus, "OnClick")
                       Assert.Equal("0:00", form.lblStatus.Text)
                       Raise(form.lblStatus, "OnClick")
                       form.btnPlay.PerformClick()
                       Tick(form, 75)
                       ' After 75 ticks the session shows 60:00 less 1:15, which is 58:45, and the
                       ' period shows 60 less 75 mod 60, which is 0:45.
                       Assert.Equal("58:45", form.lblStatus.Text)
                       Raise(form.lblStatus, "OnClick")
                       Assert.Equal({"0:45", "1"}, {form.lblStatus.Text, CStr(Settings.StatusView)})
                       Raise(form.lblStatus, "OnClick")
                       Assert.Equal({"58:45", "0"}, {form.lblStatus.Text, CStr(Settings.StatusView)})
                       ' This click leaves the period view chosen, so the next run shows the full
                       ' 1:00 period as soon as Play is pressed.
                       Raise(form.lblStatus, "OnClick")
                   End Sub)
        RunProgram(Sub(form)
                       form.btnPlay.PerformClick()
                       Assert.Equal("1:00", form.lblStatus.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub APlayerFailureShowsTheErrorAndLeavesTheWindowInItsFirstState()
        RunProgram(Sub(form)
                       form.btnPlay.PerformClick()
                       ' An empty track list makes the player throw on Play; the window shows the
                       ' error and undoes the start.
                       Assert.Equal({"An error occured with iTunes"}, Errors)
                       AssertFirstState(form)
                   End Sub, TrackList:="")
    End Sub

    <Fact>
    Public Sub AlwaysOnTopAndShowInTaskbarFlipTheWindowAndAreReadBackOnRestart()
        RunProgram(Sub(form)
                       ' Each item starts checked, so one click turns both settings off. The
                       ' second run must read them back as off, and turning always-on-top on again
                       ' must be saved.
                       form.AlwaysOnTopToolStripMenuItem.PerformClick()
                       form.ShowInTaskbarToolStripMenuItem.PerformClick()
                       Assert.False(form.TopMost OrElse form.ShowInTaskbar)
                   End Sub)
        RunProgram(Sub(form)
                       Assert.False(form.TopMost OrElse form.ShowInTaskbar)
                       Assert.False(form.AlwaysOnTopToolStripMenuItem.Checked OrElse form.ShowInTaskbarToolStripMenuItem.Checked)
                       form.AlwaysOnTopToolStripMenuItem.PerformClick()
                       Assert.True(form.TopMost)
                   End Sub)
        Settings.Reload()
        Assert.True(Settings.AlwaysOnTop)
        Assert.False(Settings.ShowInTaskbar)
    End Sub

    <Fact>
    Public Sub CloseAndExitEndTheProgramWithTheSettingsSaved()
        For Each way As String In {"Close", "Exit"}
            ' Each way starts from first-run preferences saved to disk. Afterwards the window is
            ' disposed, its timer is stopped, and IsFirstRun has been saved as False.
            ResetPreferences(FirstRun:=True)
            Settings.Save()
            Dim window As GarvaLix.MainForm = Nothing
            RunProgram(Sub(form)
                           window = form
                           form.btnPlay.PerformClick()
                           If way = "Close" Then form.btnClose.PerformClick() Else form.ExitToolStripMenuItem.PerformClick()
                       End Sub)
            Assert.True(window.IsDisposed)
            Assert.False(window.Timer.Enabled)
            Settings.Reload()
            Assert.False(Settings.IsFirstRun)
        Next
    End Sub

    <Fact>
    Public Sub TrayIconDoubleClickRestoresTheWindow()
        RunProgram(Sub(form)
                       ' A double click on the tray icon must bring a minimized window back to
                       ' normal.
                       form.WindowState = FormWindowState.Minimized
                       Raise(form.NotifyIcon, "OnDoubleClick")
                       Assert.Equal(FormWindowState.Normal, form.WindowState)
                   End Sub)
    End Sub

    ''' <summary>
    ''' The first state: Play and Change captions, an empty status, Change and the timer disabled,
    ''' and both number boxes editable.
    ''' </summary>
    Private Sub AssertFirstState(ByVal Form As GarvaLix.MainForm)
        Assert.Equal({"Play", "Change", ""}, {Form.btnPlay.Text, Form.btnChange.Text, Form.lblStatus.Text})
        Assert.False(Form.btnChange.Enabled OrElse Form.Timer.Enabled)
        Assert.True(Form.txtPlayFor.Enabled AndAlso Form.txtChangeEvery.Enabled)
    End Sub
End Class
