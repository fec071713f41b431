''' <summary>
''' Checks one first launch: preferences set before RunProgram must show on the form, and afterwards
''' ApplicationID must be non-empty, IsFirstRun cleared, and the browsed address must carry that ID.
''' </summary>
<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub FirstStartReadsThePreferencesMakesAnIdOpensTheSiteAndShowsExpired()
        ResetPreferences(FirstRun:=True)
        Settings.PlayFor = "45"
        Settings.ChangeEvery = "3"
        Settings.AlwaysOnTop = False
        Settings.ShowInTaskbar = False
        RunProgram(Sub(form)
                       Assert.Equal("45", form.txtPlayFor.Text)
                       Assert.Equal("3", form.txtChangeEvery.Text)
                       Assert.False(form.TopMost)
                       Assert.False(form.ShowInTaskbar)
                       Assert.Equal("upgrade ÜberHour now", form.lnkPromo.Text)
                   End Sub)
        Dim id As Guid = Settings.ApplicationID
        Assert.NotEqual(Guid.Empty, id)
        Assert.False(Settings.IsFirstRun)
        ' Polls until something is browsed, so the comparison below doesn't run before an address
        ' is recorded.
        WaitUntil(Function() Browsed().Length > 0)
        ' "%5b" and "%5d" are URL-encoded brackets, giving the key installation[unique_id]; the
        ' one-element array also requires exactly one browsed address.
        Assert.Equal({Site & "/?installation%5bunique_id%5d=" & id.ToString()}, Browsed())
    End Sub
End Class
