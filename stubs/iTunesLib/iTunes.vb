' A plain stand-in for the iTunes COM type library (iTunesLib), which cannot be had here. It holds
' only the members GarvaLix calls. It plays nothing: it keeps a track list, a current track and
' whether it plays, and prints each command it gets and the track it lands on.
' The track list is a text file, one track a line: artist, album and title, tab-separated. Its
' path comes from the ITUNES_TRACKS environment variable, else tracks.txt beside this library.

Public Interface IITTrack
    ReadOnly Property Artist() As String
    ReadOnly Property Album() As String
    ReadOnly Property Name() As String
    ReadOnly Property PlayOrderIndex() As Integer
End Interface

Public Interface IITTrackCollection
    ReadOnly Property Count() As Integer
    ReadOnly Property ItemByPlayOrder(ByVal Index As Integer) As IITTrack
End Interface

Public Interface IITPlaylist
    ReadOnly Property Tracks() As IITTrackCollection
End Interface

Public Interface IiTunes
    Sub Play()
    Sub Pause()
    Sub [Stop]()
    Sub NextTrack()
    Sub PreviousTrack()
    ReadOnly Property CurrentTrack() As IITTrack
    ReadOnly Property CurrentPlaylist() As IITPlaylist
End Interface

Public Interface iTunesApp
    Inherits IiTunes
End Interface

Friend Class Track
    Implements IITTrack
    Private m_Fields() As String
    Private m_Index As Integer

    Public Sub New(ByVal Line As String, ByVal Index As Integer)
        m_Fields = (Line & vbTab & vbTab).Split(ControlChars.Tab)
        m_Index = Index
    End Sub

    Public ReadOnly Property Artist() As String Implements IITTrack.Artist
        Get
            Return m_Fields(0)
        End Get
    End Property

    Public ReadOnly Property Album() As String Implements IITTrack.Album
        Get
            Return m_Fields(1)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IITTrack.Name
        Get
            Return m_Fields(2)
        End Get
    End Property

    ' Counts from 1, as ItemByPlayOrder does.
    Public ReadOnly Property PlayOrderIndex() As Integer Implements IITTrack.PlayOrderIndex
        Get
            Return m_Index
        End Get
    End Property
End Class

Public Class iTunesAppClass
    Implements iTunesApp, IITPlaylist, IITTrackCollection

    Private m_Tracks As New List(Of Track)
    Private m_Current As Integer = -1
    Private m_State As String = "stopped"

    Public Sub New()
        Dim path As String = Environment.GetEnvironmentVariable("ITUNES_TRACKS")
        If String.IsNullOrEmpty(path) Then
            path = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Track).Assembly.Location), "tracks.txt")
        End If
        For Each line As String In IO.File.ReadAllLines(path)
            If line.Trim() <> "" Then m_Tracks.Add(New Track(line, m_Tracks.Count + 1))
        Next
    End Sub

    Public Sub Play() Implements IiTunes.Play
        If m_Current = -1 Then Move(1)
        Report("Play", "playing")
    End Sub

    Public Sub Pause() Implements IiTunes.Pause
        Report("Pause", "paused")
    End Sub

    Public Sub [Stop]() Implements IiTunes.Stop
        m_Current = -1
        Report("Stop", "stopped")
    End Sub

    Public Sub NextTrack() Implements IiTunes.NextTrack
        Move(1)
        Report("NextTrack", m_State)
    End Sub

    Public Sub PreviousTrack() Implements IiTunes.PreviousTrack
        Move(-1)
        Report("PreviousTrack", m_State)
    End Sub

    ' Moves along the list; before the first and after the last there is no current track.
    Private Sub Move(ByVal Offset As Integer)
        If m_Tracks.Count = 0 Then Throw New InvalidOperationException("The track list is empty")
        m_Current += Offset
        If m_Current < 0 OrElse m_Current >= m_Tracks.Count Then m_Current = -1
    End Sub

    Private Sub Report(ByVal Command As String, ByVal State As String)
        m_State = IIf(m_Current = -1, "stopped", State)
        Dim track As IITTrack = CurrentTrack
        If track Is Nothing Then
            Console.WriteLine("iTunes: {0} -> {1}, no track", Command, m_State)
        Else
            Console.WriteLine("iTunes: {0} -> {1} #{2} {3} / {4} / {5}", Command, m_State, track.PlayOrderIndex, track.Artist, track.Album, track.Name)
        End If
    End Sub

    Public ReadOnly Property CurrentTrack() As IITTrack Implements IiTunes.CurrentTrack
        Get
            If m_Current = -1 Then Return Nothing
            Return m_Tracks(m_Current)
        End Get
    End Property

    Public ReadOnly Property CurrentPlaylist() As IITPlaylist Implements IiTunes.CurrentPlaylist
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Tracks() As IITTrackCollection Implements IITPlaylist.Tracks
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements IITTrackCollection.Count
        Get
            Return m_Tracks.Count
        End Get
    End Property

    Public ReadOnly Property ItemByPlayOrder(ByVal Index As Integer) As IITTrack Implements IITTrackCollection.ItemByPlayOrder
        Get
            Return m_Tracks(Index - 1)
        End Get
    End Property
End Class
