''' <summary>
''' Checks the URLs the program hands to the browser, read back through Browsed from the log that
''' each browser process appends to. Every opening is a separate process, so the log's order can
''' vary; the assertions therefore sort the URLs by length.
''' </summary>
<Collection("Program")>
Public Class SiteTests
    Public Sub New()
        ResetPreferences()
    End Sub

    ''' <summary>
    ''' The Expired dialog appears at start. OK opens the bare site, and Cancel opens nothing.
    ''' Clicking the dialog's link before OK still yields a single site URL, so the link and OK open
    ''' it only once between them.
    ''' </summary>
    <Theory>
    <InlineData("OK_Button", False)>
    <InlineData("OK_Button", True)>
    <InlineData("Cancel_Button", False)>
    Public Sub ExpiredOpensTheSiteOnceOnOkOrItsLinkAndSetsTheUpgradePromotion(ByVal Button As String, ByVal ClickTheLinkFirst As Boolean)
        RunProgram(Sub(form)
                       ' After the Expired dialog, the promotion link offers the upgrade.
                       Assert.Equal("upgrade ÜberHour now", form.lnkPromo.Text)
                       form.MyGarvaLixMenuItem.PerformClick()
                   End Sub, Answer:=Sub(dialog)
                                        If ClickTheLinkFirst Then ClickLink(dialog.LinkLabel1)
                                        Click(dialog, Button)
                                    End Sub)
        ' The page carries the version and the installation ID in the 32-digit "N" format, the
        ' same page the menu item opens.
        Dim page As String = $"{Site}/?version_id={Version}&installation_id={Settings.ApplicationID:N}"
        Dim expected() As String = If(Button = "OK_Button", {Site & "/", page}, {page})
        WaitUntil(Function() Browsed().Length >= expected.Length)
        Assert.Equal(expected, Browsed().OrderBy(Function(url) url.Length))
    End Sub

    <Fact>
    Public Sub WebsiteLinkMyUberHourAndThePromoLinkOpenTheSiteWithTheIds()
        RunProgram(Sub(form)
                       ClickLink(form.lnkWebsite)
                       form.MyGarvaLixMenuItem.PerformClick()
                       Raise(form.lnkPromo, "OnClick")
                   End Sub)
        Dim page As String = $"{Site}/?version_id={Version}&installation_id={Settings.ApplicationID:N}"
        WaitUntil(Function() Browsed().Length = 3)
        Assert.Equal({page, page, page & "&promo_id="}, Browsed().OrderBy(Function(url) url.Length))
    End Sub

    <Fact>
    Public Sub SendCurrentSongAndSharePlaylistCarryThePlaylistAndTheTrack()
        RunProgram(Sub(form)
                       form.btnPlay.PerformClick()
                       form.SendCurrentSongMenuItem.PerformClick()
                       form.SharePlaylistMenuItem.PerformClick()
                       form.btnChange.PerformClick()
                       form.SendCurrentSongMenuItem.PerformClick()
                   End Sub, TrackList:="Ann & Bo" & vbTab & "Album" & vbTab & "Rock & Roll Song")
        WaitUntil(Function() Browsed().Length = 3)
        ' In these URLs the playlist ID is a 36-character hyphenated GUID, unlike the 32-digit
        ' form in the service reports.
        Dim playlist As String = Text.RegularExpressions.Regex.Match(String.Join(" ", Browsed()), "playlist_id=([0-9a-f-]{36})").Groups(1).Value
        Dim song As String = $"{Site}/send_song?version_id={Version}&installation_id={Settings.ApplicationID:N}&playlist_id={playlist}"
        ' Artist and title are form-encoded, so spaces become + and & becomes %26. The first Send
        ' carries them. The Send after Change has no current track with a single track and so
        ' sends neither, and Share carries only the playlist.
        Assert.Equal({$"{Site}/share_playlist?playlist_id={playlist}", song, song & "&artist_id=Ann+%26+Bo&title_id=Rock+%26+Roll+Song"}, Browsed().OrderBy(Function(url) url.Length))
    End Sub
End Class
