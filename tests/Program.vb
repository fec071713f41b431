Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs GarvaLix as its Sub Main does, joined to the stand-ins as the README's start command
''' joins them: the service through http_proxy, the browser through BROWSER, the iTunes stand-in
''' on a track list of the test's own. Each run has a thread of its own, as the program has, with
''' its own My.Application and My.Forms.
''' </summary>
Friend Module Program
    Public Const Site As String = "http://www.songswitch.example"
    Public Const Version As String = "c41a736f45224777a3627e25746ddc20"
    Public Const Tracks As String = "Artist A" & vbTab & "Album A" & vbTab & "Track 1" & vbLf & "Artist B" & vbTab & "Album B" & vbTab & "Track 2" & vbLf & "Artist C" & vbTab & "Album C" & vbTab & "Track 3"
    Public Errors As New List(Of String)
    Public Player As IO.StringWriter
    Private ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly ServiceLines As New List(Of String)
    Private ReadOnly Port As Integer = FreePort()
    Private Service As Process

    ''' <summary>Joins the stand-ins to the program, before the first test.</summary>
    Public Sub Prepare()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & Port)
        Environment.SetEnvironmentVariable("BROWSER", "mono " & IO.Path.Combine(Here, "Browser.exe"))
        StartService()
        ' Mono hands every thread's BackgroundWorker completions to the thread that first made a
        ' WinForms synchronization context: here one that runs as long as the tests do.
        Dim made As New ManualResetEventSlim()
        Dim completions As New Thread(Sub()
                                          SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                          made.Set()
                                          Application.Run()
                                      End Sub)
        completions.IsBackground = True
        completions.Start()
        made.Wait()
    End Sub

    Public ReadOnly Property Settings() As GarvaLix.My.MySettings
        Get
            Return GarvaLix.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' Sets the preferences to the defaults: with no installation ID, as a first start finds them,
    ''' or else as a start before had left them.
    ''' </summary>
    Public Sub ResetPreferences(Optional ByVal FirstRun As Boolean = False)
        For Each setting As Configuration.SettingsProperty In Settings.Properties
            Settings(setting.Name) = ComponentModel.TypeDescriptor.GetConverter(setting.PropertyType).ConvertFromInvariantString(CStr(setting.DefaultValue))
        Next
        If Not FirstRun Then
            Settings.IsFirstRun = False
            Settings.ApplicationID = Guid.NewGuid()
        End If
    End Sub

    ''' <summary>
    ''' Starts the program, answers the Expired dialog with Answer (by default Cancel) and each error
    ''' dialog with OK, runs Script once the main window is up, then closes the window if it is
    ''' still open, and waits for the program to end.
    ''' </summary>
    Public Sub RunProgram(ByVal Script As Action(Of GarvaLix.MainForm), Optional ByVal TrackList As String = Tracks, Optional ByVal Answer As Action(Of GarvaLix.Expired) = Nothing)
        Dim trackFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(trackFile, TrackList)
        Environment.SetEnvironmentVariable("ITUNES_TRACKS", trackFile)
        Environment.SetEnvironmentVariable("BROWSER_LOG", IO.Path.GetTempFileName())
        SyncLock ServiceLines
            ServiceLines.Clear()
        End SyncLock
        Errors.Clear()
        Player = New IO.StringWriter()
        Console.SetOut(IO.TextWriter.Synchronized(Player))
        Dim failure As Exception = New Exception("The main window was not shown")
        Dim run As New Thread(
            Sub()
                ' My.Settings saves itself when the My.Application of the thread that first reads it
                ' shuts down: here that is each run's thread.
                GetType(GarvaLix.My.MySettings).GetField("addedHandler", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, False)
                ' Mono ticks no timer inside its own tick: one answers the dialogs, also while the other
                ' runs Script, once, a tick after the last Expired dialog was answered and Load ended.
                Dim started As Boolean = False
                Dim dialogs As New Windows.Forms.Timer With {.Interval = 50}
                Dim start As New Windows.Forms.Timer With {.Interval = 50}
                AddHandler dialogs.Tick, Sub()
                                             For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(form) form.Visible).ToArray()
                                                 If TypeOf dialog Is GarvaLix.Expired Then
                                                     If Answer Is Nothing Then Click(dialog, "Cancel_Button") Else Answer(dialog)
                                                     start.Stop()
                                                     start.Start()
                                                 ElseIf TypeOf dialog Is GarvaLix.ErrorDialog Then
                                                     Errors.Add(DirectCast(dialog, GarvaLix.ErrorDialog).lblError.Text)
                                                     Click(dialog, "OK_Button")
                                                 End If
                                             Next
                                         End Sub
                AddHandler start.Tick, Sub()
                                           start.Stop()
                                           If started OrElse Application.OpenForms.OfType(Of GarvaLix.Expired)().Any(Function(dialog) dialog.Visible) Then Return
                                           started = True
                                           Dim form As GarvaLix.MainForm = GarvaLix.My.MyProject.Forms.MainForm
                                           failure = Nothing
                                           Try
                                               Script(form)
                                           Catch ex As Exception
                                               failure = ex
                                           End Try
                                           If Not form.IsDisposed Then form.Close()
                                       End Sub
                dialogs.Start()
                Try
                    GarvaLix.My.MyApplication.Main(New String() {})
                Catch ex As Exception
                    failure = ex
                End Try
                dialogs.Dispose()
                start.Dispose()
            End Sub)
        run.IsBackground = True
        run.SetApartmentState(ApartmentState.STA)
        run.Start()
        If Not run.Join(60000) Then Throw New TimeoutException("The program did not end")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Public Sub Click(ByVal Form As Form, ByVal Button As String)
        DirectCast(Form.Controls.Find(Button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Has a control or component raise an event, as a user's click does.</summary>
    Public Sub Raise(ByVal Target As Object, ByVal Method As String, Optional ByVal Args As EventArgs = Nothing)
        Target.GetType().GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, New Object() {If(Args, EventArgs.Empty)})
    End Sub

    Public Sub ClickLink(ByVal Link As LinkLabel)
        Raise(Link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Link.Links(0)))
    End Sub

    ''' <summary>Ticks of the window's one-second Timer.</summary>
    Public Sub Tick(ByVal Form As GarvaLix.MainForm, Optional ByVal Times As Integer = 1)
        For i As Integer = 1 To Times
            Raise(Form.Timer, "OnTick")
        Next
    End Sub

    ''' <summary>Waits up to 20 seconds for Condition, running the program's messages on its thread.</summary>
    Public Sub WaitUntil(ByVal Condition As Func(Of Boolean))
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do Until Condition() OrElse clock.Elapsed.TotalSeconds > 20
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The lines the iTunes stand-in printed in this run.</summary>
    Public Function Said() As String()
        Return Player.ToString().Split(ControlChars.Lf).Where(Function(line) line.StartsWith("iTunes: ")).ToArray()
    End Function

    ''' <summary>The URLs the browser stand-in was given in this run.</summary>
    Public Function Browsed() As String()
        Return IO.File.ReadAllLines(Environment.GetEnvironmentVariable("BROWSER_LOG"))
    End Function

    ''' <summary>The lines the service stand-in printed since this run, or it, started.</summary>
    Public Function ServiceSaid(ByVal Start As String) As String()
        SyncLock ServiceLines
            Return ServiceLines.Where(Function(line) line.StartsWith(Start)).ToArray()
        End SyncLock
    End Function

    ''' <summary>The reports of this installation the service stand-in received in this run.</summary>
    Public Function Reports() As String()
        Return ServiceSaid("Service: report").Where(Function(line) line.Contains($"installation={Settings.ApplicationID:N} ")).ToArray()
    End Function

    Public Sub StartService()
        SyncLock ServiceLines
            ServiceLines.Clear()
        End SyncLock
        Service = Process.Start(New ProcessStartInfo("mono", IO.Path.Combine(Here, "Service.exe") & " " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler Service.OutputDataReceived, Sub(sender, e)
                                                   SyncLock ServiceLines
                                                       If e.Data IsNot Nothing Then ServiceLines.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        Service.BeginOutputReadLine()
        WaitUntil(Function() ServiceSaid("Service: listening").Length > 0)
    End Sub

    Public Sub StopService()
        Service.Kill()
        Service.WaitForExit()
    End Sub

    Private Function FreePort() As Integer
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = DirectCast(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function
End Module

''' <summary>The stand-ins and the program's thread, which every test shares, one test at a time.</summary>
<CollectionDefinition("Program")>
Public Class StandIns
    Implements ICollectionFixture(Of StandIns), IDisposable

    Public Sub New()
        Prepare()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopService()
    End Sub
End Class
