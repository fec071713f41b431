' Plays tracks through iTunesPlayer for a set number of minutes and skips to the next track at a
' fixed interval, showing a countdown and a progress bar. Play, pause, resume, change and reset
' form a state machine over IsStarted and IsPlaying. Each Timer tick counts one elapsed second in
' UpdateInterval, which skips tracks and ends the session. Every track change queues a parameter
' dictionary, and a BackgroundWorker drains the queue, posting each entry as a form-encoded
' request to the service's /api path. Menu items and links open pages on the same site in the
' default browser, passing, depending on the page, the installation ID, version, playlist ID or
' promotion.
Imports iTunesLib

Public Class MainForm

    Private Const BASE_URL As String = "http://www.songswitch.example"
    ''' <summary>
    ''' Parsed with CDate on load; once it has passed, the expired dialog is shown.
    ''' </summary>
    Private Const EXPIRES As String = "4/1/2008"


    ''' <summary>
    ''' Sent with its hyphens removed as the version field of every API post and most browser links.
    ''' </summary>
    Private Const VERSION As String = "c41a736f-4522-4777-a362-7e25746ddc20"

    ''' <summary>
    ''' WithEvents lets this form handle events the player raises; it is created once on load and
    ''' disposed with the form.
    ''' </summary>
    Private WithEvents m_iTunesPlayer As iTunesPlayer
    ''' <summary>
    ''' Together with m_isStarted this picks the branch in btnPlay_Click: both False is stopped,
    ''' both True is playing, and started but not playing is paused.
    ''' </summary>
    Private m_isPlaying As Boolean
    Private m_isStarted As Boolean
    ''' <summary>
    ''' Counts Timer ticks since the session started, read as seconds; kept across a pause and set
    ''' back to 0 by ResetInterval.
    ''' </summary>
    Private m_ElapsedTime As Integer
    ''' <summary>
    ''' Session length and change period in seconds, taken as the entered minutes times 60.
    ''' </summary>
    Private m_TotalTime As Integer
    Private m_IntervalPeriod As Integer
    Private m_StatusView As Integer
    ''' <summary>
    ''' A fresh Guid per session, sent with every song event so separate sessions are reported under
    ''' separate playlists; cleared by ResetWindow.
    ''' </summary>
    Private m_CurrentPlaylistID As Guid

    ''' <summary>
    ''' Shared by the UI thread, which enqueues, and the BackgroundWorker thread, which dequeues, so
    ''' both sides take a SyncLock on it.
    ''' </summary>
    Private m_RequestQueue As Queue(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Indexed by Promotions enum values, so its entries must stay in enum order.
    ''' </summary>
    Private m_PromotionList As List(Of Promotion)
    Private m_CurrentPromo As Promotion

    ''' <summary>
    ''' Sent as the song[force_change] value: 0 when the interval moved to the next track, 1 when
    ''' the user pressed Change.
    ''' </summary>
    Private Enum EventType
        OrganicSongChange = 0
        ForcedSongChange = 1
    End Enum

    ''' <summary>
    ''' Chooses whether lblStatus counts down the whole session or only the current interval; stored
    ''' in settings as an Integer.
    ''' </summary>
    Private Enum StatusViewTypes
        TotalCount = 0
        PeriodCount = 1
    End Enum

    ''' <summary>
    ''' Query keys for pages opened in the browser.
    ''' </summary>
    Private Class PromoParamKey
        Public Const VersionID As String = "version_id"
        Public Const ApplicationID As String = "installation_id"
        Public Const PlaylistID As String = "playlist_id"
        Public Const PromotionID As String = "promo_id"
        Public Const SongArtist As String = "artist_id"
        Public Const SongAlbum As String = "album_id"
        Public Const SongTitle As String = "title_id"
    End Class

    ''' <summary>
    ''' Form field names for posts to the /api path; the bracketed names group fields by
    ''' installation, playlist and song.
    ''' </summary>
    Private Class ApiParamKey
        Public Const VersionID As String = "version"
        Public Const ApplicationID As String = "installation[unique_id]"
        Public Const PlaylistID As String = "playlist[unique_id]"
        Public Const PlaylistChangePeriod As String = "playlist[change_every]"
        Public Const PlaylistDuration As String = "playlist[duration]"
        Public Const SongArtist As String = "song[artist]"
        Public Const SongAlbum As String = "song[album]"
        Public Const SongTitle As String = "song[track]"
        Public Const EventType As String = "song[force_change]"
    End Class

    ''' <summary>
    ''' Values are positions in PromotionList, numbered from 0 in declaration order.
    ''' </summary>
    Public Enum Promotions
        GetMore
        TakingABreak
        SharePlaylist
        Upgrade
    End Enum

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_iTunesPlayer IsNot Nothing Then Exit Sub ' Mono loads the form again when ShowInTaskbar recreates its handle
        ' The player is created here, before settings load, and the guard above checks it so the
        ' rest of the load runs once.
        m_iTunesPlayer = New iTunesPlayer

        '//load preferences
        txtPlayFor.Text = My.Settings.PlayFor
        txtChangeEvery.Text = My.Settings.ChangeEvery
        AlwaysOnTopToolStripMenuItem.Checked = My.Settings.AlwaysOnTop
        ShowInTaskbarToolStripMenuItem.Checked = My.Settings.ShowInTaskbar
        Me.TopMost = AlwaysOnTopToolStripMenuItem.Checked
        Me.ShowInTaskbar = ShowInTaskbarToolStripMenuItem.Checked
        StatusView = My.Settings.StatusView

        ' An unset installation ID is replaced with a new random Guid, so later links and posts
        ' carry the same ID.
        If ApplicationID = Nothing Then
            My.Settings.ApplicationID = Guid.NewGuid()
        End If

        ' On the first run the site's start page opens with the installation ID, sent with its
        ' hyphens, unlike the other links; the flag is then cleared.
        If My.Settings.IsFirstRun Then
            Dim params As Dictionary(Of String, String) = New Dictionary(Of String, String)
            params.Add(ApiParamKey.ApplicationID, ApplicationID.ToString())
            OpenBrowser("/", params)
            My.Settings.IsFirstRun = False 'our first run is over
        End If

        '//promo setup
        RequestQueue = New Queue(Of Dictionary(Of String, String))
        PromotionList = New List(Of Promotion)
        ' Added in the same order as the Promotions enum: GetMore 0, TakingABreak 1, SharePlaylist
        ' 2, Upgrade 3.
        PromotionList.Add(New Promotion("Get more with ÜberHour and visit My ÜberHour online", ""))
        PromotionList.Add(New Promotion("taking a break? visit My ÜberHour online", ""))
        PromotionList.Add(New Promotion("share ÜberHour playlist with your friends", ""))
        PromotionList.Add(New Promotion("upgrade ÜberHour now", ""))
        ' Setting CurrentPromo also sets lnkPromo's text.
        CurrentPromo = PromotionList(Promotions.GetMore)


        ' ShowDialog blocks until the expired dialog closes; the load then carries on.
        Dim ExpirationDate As DateTime = CDate(EXPIRES)
        If ExpirationDate < Now Then
            Expired.ShowDialog(Me)

        End If

    End Sub

    ''' <summary>
    ''' One handler for the button and the menu item acts as a three-state toggle: stopped starts a
    ''' session, playing pauses, paused resumes.
    ''' </summary>
    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click, PlayToolStripMenuItem.Click
        If IsStarted = False AndAlso IsPlaying = False Then
            ' IsNumeric accepts decimals and CInt then rounds, so "0.4" passes the number check
            ' but becomes 0 and is rejected as less than 1, while "2.5" becomes 2 by banker's
            ' rounding.
            If IsNumeric(txtPlayFor.Text) = False Then
                ShowError("Play for period must be a number")
                Exit Sub
            ElseIf IsNumeric(txtChangeEvery.Text) = False Then
                ShowError("Interval period must be a number")
                Exit Sub
            ElseIf CInt(txtChangeEvery.Text.Trim()) < 1 Then
                ShowError("Interval period must be at least 1")
                Exit Sub
            ElseIf CInt(txtPlayFor.Text.Trim()) < 1 Then
                ShowError("Play for period must be at least 1")
                Exit Sub
            End If

            '//get new playlistid
            CurrentPlaylistID = Guid.NewGuid()

            '//start playing
            Try
                ' A player failure reports an error and returns the window to the stopped state
                ' before the timer is started.
                m_iTunesPlayer.Play()
            Catch ex As Exception
                ShowError("An error occured with iTunes")
                ResetWindow()
                Exit Sub
            End Try

            ' The timer starts before StartInterval sets the counters; ticks are handled on the UI
            ' thread, so none can run until this handler returns.
            Timer.Start()

            '//get interval
            StartInterval(CInt(txtPlayFor.Text.Trim()) * 60, CInt(txtChangeEvery.Text.Trim()) * 60)

            '//set interface for 'playing' state
            IsStarted = True
            IsPlaying = True
            btnPlay.Text = "Pause"
            PlayToolStripMenuItem.Text = "Pause"
            ' Change and the share and send menus are only usable while a session exists;
            ' ResetWindow disables them again.
            btnChange.Enabled = True
            ChangeToolStripMenuItem.Enabled = True
            txtChangeEvery.Enabled = False
            txtPlayFor.Enabled = False
            SendCurrentSongMenuItem.Enabled = True
            SharePlaylistMenuItem.Enabled = True


            ' Reported after StartInterval has set IntervalPeriod and TotalTime, so the post
            ' carries the period and duration.
            AddSongToAccount(CurrentPlaylistID, m_iTunesPlayer.CurrentTrack, EventType.OrganicSongChange) '//update database on new track

            '//save preferences
            My.Settings.PlayFor = txtPlayFor.Text.Trim
            My.Settings.ChangeEvery = txtChangeEvery.Text.Trim()
            My.Settings.Save()

        ElseIf IsStarted = True AndAlso IsPlaying = True Then
            Try
                ' Pausing keeps ElapsedTime and disables the timer, so Resume continues the
                ' countdown where it stopped.
                m_iTunesPlayer.Pause()
            Catch ex As Exception
                ShowError("An error occured with iTunes")
                ResetWindow()
                Exit Sub
            End Try

            '//set interface for 'pause' state
            IsPlaying = False
            btnPlay.Text = "Resume"
            PlayToolStripMenuItem.Text = "Resume"
            ' While paused the Change control becomes Reset, which btnChange_Click handles by
            ' ending the session.
            btnChange.Text = "Reset"
            ChangeToolStripMenuItem.Text = "Reset"
            Timer.Enabled = False

            CurrentPromo = PromotionList(Promotions.TakingABreak)

        Else
            Try
                m_iTunesPlayer.Play()
            Catch ex As Exception
                ShowError("An error occured with iTunes")
                ResetWindow()
                Exit Sub
            End Try

            '//set interface for 'resume' state
            IsPlaying = True
            btnPlay.Text = "Pause"
            PlayToolStripMenuItem.Text = "Pause"
            btnChange.Text = "Change"
            ChangeToolStripMenuItem.Text = "Change"
            Timer.Enabled = True

            CurrentPromo = PromotionList(Promotions.SharePlaylist)


        End If
    End Sub

    ''' <summary>
    ''' While playing, this skips a track and reports it as forced; while paused, it ends the
    ''' session. A forced skip does not restart the interval, so the next automatic change still
    ''' comes at the next multiple of IntervalPeriod.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click, ChangeToolStripMenuItem.Click
        If IsStarted = True AndAlso IsPlaying = True Then
            Try
                m_iTunesPlayer.NextTrack()
            Catch ex As Exception
                ShowError("An error occured with iTunes")
                ResetWindow()
                Exit Sub
            End Try
            AddSongToAccount(CurrentPlaylistID, m_iTunesPlayer.CurrentTrack, EventType.ForcedSongChange)
        ElseIf IsStarted = True AndAlso IsPlaying = False Then
            Try
                m_iTunesPlayer.StopPlayer()
            Catch ex As Exception
                ShowError("An error occured with iTunes")
                ResetWindow()
                Exit Sub
            End Try
            ' Runs after StopPlayer succeeds; on failure the catch above has already reset the
            ' window.
            ResetWindow()

            CurrentPromo = PromotionList(Promotions.SharePlaylist)

        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click, ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Flips between the whole-session and current-interval countdowns and refreshes the label at
    ''' once instead of waiting for the next tick.
    ''' </summary>
    Private Sub lblStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStatus.Click
        If StatusView = StatusViewTypes.TotalCount Then
            StatusView = StatusViewTypes.PeriodCount
        Else
            StatusView = StatusViewTypes.TotalCount
        End If

        '//update preferences
        lblStatus.Text = FormatTime(TotalTime, IntervalPeriod, ElapsedTime, StatusView = StatusViewTypes.TotalCount)
        My.Settings.StatusView = StatusView
        My.Settings.Save()
    End Sub

    Private Sub lnkWebsite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWebsite.LinkClicked
        Dim params As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' Browser links send the version and installation ID with hyphens removed, matching the
        ' API posts.
        params.Add(PromoParamKey.VersionID, VERSION.Replace("-", ""))
        params.Add(PromoParamKey.ApplicationID, ApplicationID.ToString().Replace("-", ""))

        OpenBrowser("/", params)
    End Sub

    Private Sub lnkPromo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPromo.Click

        Dim params As Dictionary(Of String, String) = New Dictionary(Of String, String)
        params.Add(PromoParamKey.VersionID, VERSION.Replace("-", ""))
        params.Add(PromoParamKey.ApplicationID, ApplicationID.ToString().Replace("-", ""))
        ' The PromoId of the promotion now shown on the link is sent as promo_id.
        params.Add(PromoParamKey.PromotionID, CurrentPromo.PromoId)

        OpenBrowser("/", params)
    End Sub

    ''' <summary>
    ''' The player is released when the form is disposed, then the timer is stopped.
    ''' </summary>
    Private Sub MainForm_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        m_iTunesPlayer.Dispose()
        m_iTunesPlayer = Nothing
        Timer.Stop()
    End Sub

    ''' <summary>
    ''' Restores a minimised window from the tray icon.
    ''' </summary>
    Private Sub NotifyIcon_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon.DoubleClick
        Me.WindowState = FormWindowState.Normal
        Me.Focus()
    End Sub

    Private Sub AlwaysOnTopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlwaysOnTopToolStripMenuItem.Click
        ' The new state comes from the current check mark and is then applied to the item, the
        ' form and the saved settings.
        Dim newValue As Boolean = Not AlwaysOnTopToolStripMenuItem.Checked
        AlwaysOnTopToolStripMenuItem.Checked = newValue
        Me.TopMost = newValue

        My.Settings.AlwaysOnTop = newValue
        My.Settings.Save()
    End Sub

    Private Sub ShowInTaskbarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowInTaskbarToolStripMenuItem.Click
        Dim newValue As Boolean = Not ShowInTaskbarToolStripMenuItem.Checked
        ShowInTaskbarToolStripMenuItem.Checked = newValue
        Me.ShowInTaskbar = newValue

        My.Settings.ShowInTaskbar = newValue
        My.Settings.Save()
    End Sub

    Private Sub MyGarvaLixMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyGarvaLixMenuItem.Click
        Dim params As Dictionary(Of String, String) = New Dictionary(Of String, String)
        params.Add(PromoParamKey.VersionID, VERSION.Replace("-", ""))
        params.Add(PromoParamKey.ApplicationID, ApplicationID.ToString().Replace("-", ""))

        OpenBrowser("/", params)

    End Sub

    ''' <summary>
    ''' Artist and title are added only when the player has a current track; the playlist ID is sent
    ''' with its hyphens.
    ''' </summary>
    Private Sub SendCurrentSongMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendCurrentSongMenuItem.Click
        Dim track As IITTrack = m_iTunesPlayer.CurrentTrack
        Dim params As Dictionary(Of String, String) = New Dictionary(Of String, String)
        params.Add(PromoParamKey.VersionID, VERSION.Replace("-", ""))
        params.Add(PromoParamKey.ApplicationID, ApplicationID.ToString().Replace("-", ""))
        params.Add(PromoParamKey.PlaylistID, CurrentPlaylistID.ToString())
        If track IsNot Nothing Then
            params.Add(PromoParamKey.SongArtist, track.Artist)
            params.Add(PromoParamKey.SongTitle, track.Name)
        End If

        OpenBrowser("/send_song", params)
    End Sub

    Private Sub SharePlaylistMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SharePlaylistMenuItem.Click
        Dim params As Dictionary(Of String, String) = New Dictionary(Of String, String)
        params.Add(PromoParamKey.PlaylistID, CurrentPlaylistID.ToString())

        OpenBrowser("/share_playlist", params)
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and drains the queue one request at a time; a failed post is
    ''' dropped, not retried, and the loop moves on.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        While RequestQueue.Count > 0
            Dim params As Dictionary(Of String, String)
            SyncLock RequestQueue
                params = RequestQueue.Dequeue()
            End SyncLock
            Dim queryString As String = ToQueryString(params)

            Try
                ApiRequest(queryString)
            Catch ex As Exception
                '//most likely internet has excepted us from sending -- don't worry about it
            End Try
        End While
    End Sub

    ''' <summary>
    ''' An item enqueued after the loop saw an empty queue, but before the worker finished, finds
    ''' IsBusy still True, so SendRequest does not start the worker; this restarts it for such
    ''' items.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If RequestQueue.Count > 0 Then BackgroundWorker1.RunWorkerAsync()
    End Sub


    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        UpdateInterval()
    End Sub

    ''' <summary>
    ''' Takes seconds. Play for 30 and Change every 5 give TotalTime 1800 and IntervalPeriod 300, so
    ''' the bar spans 0 to 300 and UpdateInterval skips at 300, 600 and so on.
    ''' </summary>
    Private Function StartInterval(ByVal TimeToRun As Integer, ByVal ChangeEvery As Integer) As Integer
        ElapsedTime = 0
        TotalTime = TimeToRun
        IntervalPeriod = ChangeEvery

        lblStatus.Text = FormatTime(TotalTime, IntervalPeriod, ElapsedTime, StatusView = StatusViewTypes.TotalCount)
        ProgressBar.Minimum = 0
        ProgressBar.Maximum = IntervalPeriod
        ProgressBar.Value = ElapsedTime Mod IntervalPeriod

        Return ElapsedTime
    End Function

    ''' <summary>
    ''' Called once per Timer tick, and each tick adds one second. The end check comes first, so at
    ''' 1800 with a 300 period, where 1800 Mod 300 is also 0, the session stops instead of skipping.
    ''' </summary>
    Private Function UpdateInterval() As Integer
        ElapsedTime += 1
        lblStatus.Text = FormatTime(TotalTime, IntervalPeriod, ElapsedTime, StatusView = StatusViewTypes.TotalCount)
        ' CurrentProgress wraps to 0 at each period boundary, which empties the progress bar and
        ' triggers the skip below.
        Dim CurrentProgress As Integer = ElapsedTime Mod IntervalPeriod
        ProgressBar.Value = CurrentProgress

        If ElapsedTime = TotalTime Then
            Try
                m_iTunesPlayer.StopPlayer()
            Catch ex As Exception
                ShowError("An error occured with iTunes")
                Exit Function
            End Try
            ResetWindow()

            CurrentPromo = PromotionList(Promotions.SharePlaylist)

        ElseIf CurrentProgress = 0 Then
            Try
                m_iTunesPlayer.NextTrack()
            Catch ex As Exception
                ShowError("An error occured with iTunes")
                Exit Function
            End Try
            ' Automatic skips are reported as organic changes.
            AddSongToAccount(CurrentPlaylistID, m_iTunesPlayer.CurrentTrack, EventType.OrganicSongChange) '//update database on new track
        End If

        Return ElapsedTime
    End Function

    ''' <summary>
    ''' Clears the count and labels but leaves TotalTime and IntervalPeriod as they were.
    ''' </summary>
    Private Function ResetInterval() As Integer
        ElapsedTime = 0
        lblStatus.Text = ""
        ProgressBar.Value = 0
        lblNextSong.Text = ""
        Return ElapsedTime
    End Function

    ''' <summary>
    ''' Returns minutes:seconds, with minutes uncapped and seconds padded to two digits.
    ''' </summary>
    Private Function FormatTime(ByVal TotalSeconds As Integer, ByVal PeriodSeconds As Integer, ByVal ElapsedSeconds As Integer, ByVal ShowTotalTime As Boolean) As String
        Dim TimeDiff As TimeSpan
        'compute total time remaining
        If ShowTotalTime Then
            ' Total mode counts down the whole session: TotalSeconds 1800 at elapsed 75 gives 1725
            ' seconds, shown as "28:45".
            TimeDiff = New TimeSpan(0, 0, TotalSeconds - ElapsedSeconds)
        ElseIf PeriodSeconds > 0 Then
            ' Mod binds tighter than subtraction, so this is the period minus the seconds into the
            ' current period. Period 60 at elapsed 75 gives 60 - 15 = 45, shown as "0:45". Before
            ' the first session the period is 0 and the time left stays 0, shown as "0:00".
            TimeDiff = New TimeSpan(0, 0, PeriodSeconds - ElapsedSeconds Mod PeriodSeconds)
        End If
        ' Math.Floor of TotalMinutes keeps minutes above 59 instead of wrapping to hours, so 3900
        ' seconds shows "65:00"; 65 seconds shows "1:05".
        Return CStr(Math.Floor(TimeDiff.TotalMinutes)) & ":" & IIf(TimeDiff.Seconds < 10, "0" & TimeDiff.Seconds, TimeDiff.Seconds)
    End Function

    ''' <summary>
    ''' Forwards the track's artist, album and name; a missing track sends nothing.
    ''' </summary>
    Private Sub AddSongToAccount(ByVal PlaylistID As Guid, ByRef Track As IITTrack, ByVal EventType As Integer)
        If Track IsNot Nothing Then
            AddSongToAccount(PlaylistID, Track.Artist, Track.Album, Track.Name, EventType)
        End If
    End Sub

    ''' <summary>
    ''' Builds the song-event post. Integer values become strings by implicit conversion, so a
    ''' 300-second period is sent as "300".
    ''' </summary>
    Private Sub AddSongToAccount(ByVal PlaylistID As Guid, ByVal Artist As String, ByVal Album As String, ByVal Title As String, ByVal EventType As Integer)
        Dim params As Dictionary(Of String, String) = New Dictionary(Of String, String)

        params.Add(ApiParamKey.VersionID, VERSION.Replace("-", ""))
        params.Add(ApiParamKey.ApplicationID, ApplicationID.ToString().Replace("-", ""))
        params.Add(ApiParamKey.PlaylistID, PlaylistID.ToString().Replace("-", ""))
        params.Add(ApiParamKey.PlaylistChangePeriod, IntervalPeriod)
        params.Add(ApiParamKey.PlaylistDuration, TotalTime)
        params.Add(ApiParamKey.SongArtist, Artist)
        params.Add(ApiParamKey.SongAlbum, Album)
        params.Add(ApiParamKey.SongTitle, Title)
        params.Add(ApiParamKey.EventType, EventType)

        SendRequest(params)
    End Sub

    ''' <summary>
    ''' Enqueues under the lock and starts the worker only when it is idle; a running worker picks
    ''' the item up in its loop or through the restart in RunWorkerCompleted.
    ''' </summary>
    Private Sub SendRequest(ByVal Params As Dictionary(Of String, String))
        SyncLock RequestQueue
            RequestQueue.Enqueue(Params)
        End SyncLock
        If BackgroundWorker1.IsBusy = False Then
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    Private Sub ApiRequest(ByVal QueryString As String)
        'set up
        Dim buffer() As Byte  '/ stores decoded version of your QueryString 
        ' ASCII is enough because ToQueryString URL-encodes every key and value, leaving only
        ' ASCII characters.
        Dim encoder As New System.Text.ASCIIEncoding
        buffer = encoder.GetBytes(QueryString)

        Dim request As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(BASE_URL & "/api"), Net.HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"
        ' ContentLength must equal the number of bytes written below.
        request.ContentLength = buffer.Length

        'Write data to request
        Dim dataStream As IO.Stream = request.GetRequestStream()
        dataStream.Write(buffer, 0, buffer.Length)
        dataStream.Close()

        'Get response
        Dim response As System.Net.HttpWebResponse
        response = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream)
        Dim document As String = reader.ReadToEnd()
        response.Close() ' frees the connection: with two left open, later posts wait for one
        Dim xd As Xml.XmlDataDocument = New Xml.XmlDataDocument()
        ' With XmlResolver set to Nothing, no external DTD or entity is fetched while the reply
        ' loads.
        xd.XmlResolver = Nothing
        ' LoadXml throws when the reply is not well-formed XML; that exception ends this request
        ' and is swallowed in DoWork.
        xd.LoadXml(document)
    End Sub

    ''' <summary>
    ''' The "?" is added only when there are parameters, so an empty dictionary opens the bare URL.
    ''' </summary>
    Public Sub OpenBrowser(ByVal URL As String, ByVal Params As Dictionary(Of String, String), Optional ByVal IsPath As Boolean = True)
        Dim QueryString As String = ToQueryString(Params)
        OpenBrowser(URL & IIf(QueryString.Length > 0, "?", "") & QueryString, IsPath)
    End Sub

    Public Sub OpenBrowser(ByVal URL As String, Optional ByVal IsPath As Boolean = True) 'path if the URL specified including piping relative path to default to the GarvaLix site
        ' With IsPath, the URL is treated as a path and prefixed with BASE_URL; otherwise it is
        ' opened as given.
        If IsPath = True Then
            URL = BASE_URL & URL
        End If
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", URL) ' Mono cannot shell-execute a URL
        Else
            Process.Start(URL)
        End If
    End Sub

    ''' <summary>
    ''' Keys and values are URL-encoded and joined with "&amp;"; a Nothing value gives "key=", so
    ''' the key is still sent.
    ''' </summary>
    Private Function ToQueryString(ByVal Params As Dictionary(Of String, String)) As String
        Dim QueryStringList As List(Of String) = New List(Of String)
        For Each Param As KeyValuePair(Of String, String) In Params
            QueryStringList.Add(Web.HttpUtility.UrlEncode(Param.Key) & "=" & IIf(IsNothing(Param.Value) = True, "", Web.HttpUtility.UrlEncode(Param.Value)))
        Next
        Return Join(QueryStringList.ToArray, "&")
    End Function

    Public Sub ShowError(ByVal ErrorText As String)
        ErrorDialog.Launch(Me, ErrorText)
    End Sub

    ''' <summary>
    ''' Returns every control and counter to the stopped state; ResetInterval clears the labels and
    ''' the progress bar.
    ''' </summary>
    Public Sub ResetWindow()
        Timer.Stop()
        ResetInterval()
        IsStarted = False
        IsPlaying = False
        btnPlay.Text = "Play"
        PlayToolStripMenuItem.Text = "Play"
        btnChange.Text = "Change"
        ChangeToolStripMenuItem.Text = "Change"
        btnChange.Enabled = False
        ChangeToolStripMenuItem.Enabled = False
        txtChangeEvery.Enabled = True
        txtPlayFor.Enabled = True
        ' Cleared until the next start makes a new one; the menus that send it are disabled below.
        CurrentPlaylistID = Nothing
        SendCurrentSongMenuItem.Enabled = False
        SharePlaylistMenuItem.Enabled = False
    End Sub

    Private Property iTunesPlayer() As iTunesPlayer
        Get
            Return m_iTunesPlayer
        End Get
        Set(ByVal value As iTunesPlayer)
            m_iTunesPlayer = value
        End Set
    End Property

    Private Property IsPlaying() As Boolean
        Get
            Return m_isPlaying
        End Get
        Set(ByVal Value As Boolean)
            m_isPlaying = Value
        End Set
    End Property

    Private Property IsStarted() As Boolean
        Get
            Return m_isStarted
        End Get
        Set(ByVal Value As Boolean)
            m_isStarted = Value
        End Set
    End Property
    Private Property ElapsedTime() As Integer
        Get
            Return m_ElapsedTime
        End Get
        Set(ByVal Value As Integer)
            m_ElapsedTime = Value
        End Set
    End Property

    Private Property TotalTime() As Integer
        Get
            Return m_TotalTime
        End Get
        Set(ByVal Value As Integer)
            m_TotalTime = Value
        End Set
    End Property

    Private Property IntervalPeriod() As Integer
        Get
            Return m_IntervalPeriod
        End Get
        Set(ByVal Value As Integer)
            m_IntervalPeriod = Value
        End Set
    End Property

    Private Property StatusView() As Integer
        Get
            Return m_StatusView
        End Get
        Set(ByVal Value As Integer)
            m_StatusView = Value
        End Set
    End Property

    ''' <summary>
    ''' Read from settings on each access, so the Guid assigned on first load is seen everywhere.
    ''' </summary>
    Private ReadOnly Property ApplicationID() As Guid
        Get
            Return My.Settings.ApplicationID
        End Get
    End Property

    Private Property CurrentPlaylistID() As Guid
        Get
            Return m_CurrentPlaylistID
        End Get
        Set(ByVal value As Guid)
            m_CurrentPlaylistID = value
        End Set
    End Property


    Private Property RequestQueue() As Queue(Of Dictionary(Of String, String))
        Get
            Return m_RequestQueue
        End Get
        Set(ByVal value As Queue(Of Dictionary(Of String, String)))
            m_RequestQueue = value
        End Set
    End Property

    Public Property PromotionList() As List(Of Promotion)
        Get
            Return m_PromotionList
        End Get
        Set(ByVal value As List(Of Promotion))
            m_PromotionList = value
        End Set
    End Property

    ''' <summary>
    ''' The setter also updates lnkPromo's text, so assigning a promotion is what changes the
    ''' visible link.
    ''' </summary>
    Public Property CurrentPromo() As Promotion
        Get
            Return m_CurrentPromo
        End Get
        Set(ByVal value As Promotion)
            lnkPromo.Text = value.Text
            m_CurrentPromo = value
        End Set
    End Property

End Class
