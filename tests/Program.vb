Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs GarvaLix as its Sub Main does, joined to the stand-ins as the README's start command
''' joins them: the service through http_proxy, the browser through BROWSER, the iTunes stand-in
''' on a track list of the test's own. The program has one thread for its windows, My.Forms and
''' My.Application; every run here takes that same one.
''' </summary>
Friend Module Program
    Public Const Site As String = "http://www.songswitch.example"
    Public Const Version As String = "c41a736f45224777a3627e25746ddc20"
    Public Const Tracks As String = "Artist A" & vbTab & "Album A" & vbTab & "Track 1" & vbLf & "Artist B" & vbTab & "Album B" & vbTab & "Track 2" & vbLf & "Artist C" & vbTab & "Album C" & vbTab & "Track 3"
    Public Errors As New List(Of String)
    Public Player As IO.StringWriter
    Private ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly ServiceLines As New List(Of String)
    Private ReadOnly Port As Integer = FreePort()
    Private Service As Process

    ' Starts the service stand-in and the program's thread, before the first test.
    Public Sub Prepare()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & Port)
        Environment.SetEnvironmentVariable("BROWSER", "mono " & IO.Path.Combine(Here, "Browser.exe"))
        StartService()
        Dim ui As New Thread(Sub()
                                 For Each item As Action In Work.GetConsumingEnumerable()
                                     item()
                                 Next
                             End Sub)
        ui.IsBackground = True
        ui.Start()
        ' My.Settings saves itself when the My.Application of the thread that first reads it shuts down.
        Work.Add(Sub() Settings.Reload())
    End Sub

    Public ReadOnly Property Settings() As GarvaLix.My.MySettings
        Get
            Return GarvaLix.My.MySettings.Default
        End Get
    End Property

    Public Sub OnProgramThread(ByVal Action As Action)
        Dim done As New ManualResetEventSlim()
        Dim failure As Exception = Nothing
        Work.Add(Sub()
                     Try
                         Action()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Starts the program with the preferences a first start has, or keeps those stored when
    ''' FirstStart is False, answers the Expired dialog with Answer (by default Cancel), runs Script
    ''' once the main window is up, then closes the window if it is still open.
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
        OnProgramThread(Sub()
                            GarvaLix.My.MyProject.Forms.Expired = Nothing
                            Dim started As Boolean = False
                            Dim timer As New Windows.Forms.Timer With {.Interval = 50}
                            AddHandler timer.Tick, Sub()
                                                       Dim shown() As Form = Application.OpenForms.Cast(Of Form).Where(Function(form) form.Visible).ToArray()
                                                       For Each dialog As Form In shown
                                                           If TypeOf dialog Is GarvaLix.Expired Then
                                                               If Answer Is Nothing Then Click(dialog, "Cancel_Button") Else Answer(dialog)
                                                               Return
                                                           ElseIf TypeOf dialog Is GarvaLix.ErrorDialog Then
                                                               Errors.Add(DirectCast(dialog, GarvaLix.ErrorDialog).lblError.Text)
                                                               Click(dialog, "OK_Button")
                                                               Return
                                                           End If
                                                       Next
                                                       For Each form As GarvaLix.MainForm In shown.OfType(Of GarvaLix.MainForm)()
                                                           If started Then Return
                                                           started = True
                                                           failure = Nothing
                                                           Try
                                                               Script(form)
                                                           Catch ex As Exception
                                                               failure = ex
                                                           End Try
                                                           If Not form.IsDisposed Then form.Close()
                                                       Next
                                                   End Sub
                            timer.Start()
                            GarvaLix.My.MyApplication.Main(New String() {})
                            timer.Dispose()
                        End Sub)
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Sets the preferences a first start finds: the defaults, and no installation ID.</summary>
    Public Sub FirstStart()
        OnProgramThread(Sub()
                            For Each setting As Configuration.SettingsProperty In Settings.Properties
                                Settings(setting.Name) = ComponentModel.TypeDescriptor.GetConverter(setting.PropertyType).ConvertFromInvariantString(CStr(setting.DefaultValue))
                            Next
                        End Sub)
    End Sub

    Public Sub Click(ByVal Form As Form, ByVal Button As String)
        DirectCast(Form.Controls.Find(Button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Has a control or component raise an event, as a user's click does.</summary>
    Public Sub Raise(ByVal Target As Object, ByVal Method As String, Optional ByVal Args As EventArgs = Nothing)
        Target.GetType().GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, New Object() {If(Args, EventArgs.Empty)})
    End Sub

    ''' <summary>One tick of the window's one-second Timer.</summary>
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

    ''' <summary>The URLs the browser stand-in was given in this run.</summary>
    Public Function Browsed() As String()
        Return IO.File.ReadAllLines(Environment.GetEnvironmentVariable("BROWSER_LOG"))
    End Function

    ''' <summary>The reports the service stand-in received in this run.</summary>
    Public Function Reports() As String()
        SyncLock ServiceLines
            Return ServiceLines.Where(Function(line) line.StartsWith("Service: report")).ToArray()
        End SyncLock
    End Function

    Public Sub StartService()
        Service = Process.Start(New ProcessStartInfo("mono", IO.Path.Combine(Here, "Service.exe") & " " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler Service.OutputDataReceived, Sub(sender, e)
                                                   SyncLock ServiceLines
                                                       If e.Data IsNot Nothing Then ServiceLines.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        Service.BeginOutputReadLine()
        WaitUntil(Function() ServiceLines.Contains("Service: listening"))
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
