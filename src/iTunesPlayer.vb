' Wraps an iTunes COM application object so callers can control playback and read track
' information. The transport methods pass each call to the app and rethrow any failure as a
' generic "iTunes error" exception that keeps the original as its inner exception. The track
' properties instead swallow failures and return Nothing. NextTrackToPlay relies on
' GetNextTrackToPlay, which finds the current track's play-order index in the current playlist.
Imports iTunesLib

Public Class iTunesPlayer
    ''' <summary>
    ''' Set in New and cleared by Dispose; after Dispose, every playback call fails with "iTunes
    ''' error".
    ''' </summary>
    Private WithEvents m_iTunesApp As iTunesApp
    Public Sub New()
        m_iTunesApp = New iTunesAppClass
    End Sub
    Public Sub Play()
        Try
            m_iTunesApp.Play()
        Catch ex As Exception
            ' The caught error stays available as InnerException; the same wrapping is repeated in
            ' each transport method.
            Throw New Exception("iTunes error", ex)
        End Try
    End Sub
    Public Sub Pause()
        Try
            m_iTunesApp.Pause()
        Catch ex As Exception
            Throw New Exception("iTunes error", ex)
        End Try
    End Sub

    Public Sub StopPlayer()
        Try
            m_iTunesApp.Stop()
        Catch ex As Exception
            Throw New Exception("iTunes error", ex)
        End Try
    End Sub
    Public Sub NextTrack()
        Try
            m_iTunesApp.NextTrack()
        Catch ex As Exception
            Throw New Exception("iTunes error", ex)
        End Try
    End Sub
    Public Sub PreviousTrack()
        Try
            m_iTunesApp.PreviousTrack()
        Catch ex As Exception
            Throw New Exception("iTunes error", ex)
        End Try
    End Sub

    Public Sub Dispose()
        m_iTunesApp = Nothing
    End Sub
    Private Function GetNextTrackToPlay() As IITTrack
        Dim nextTrack As IITTrack = Nothing
        Try
            Dim index As Integer
            Dim playlist As IITPlaylist
            Dim tracks As IITTrackCollection
            ' If no track is current, reading PlayOrderIndex throws, and that error is rethrown
            ' below.
            index = m_iTunesApp.CurrentTrack.PlayOrderIndex
            playlist = m_iTunesApp.CurrentPlaylist
            tracks = playlist.Tracks

            ' No wrap-around. Play-order indexes count from 1, so the next track is looked up only
            ' while index + 1 is at most Count. For example, with 5 tracks an index of 5 gives Nothing.
            If index + 1 <= tracks.Count Then
                nextTrack = tracks.ItemByPlayOrder(index + 1)
            End If
        Catch ex As Exception
            Throw New Exception("iTunes error", ex)
        End Try
        Return nextTrack
    End Function

    Public ReadOnly Property iTunesApp() As iTunesApp
        Get
            Return Me.m_iTunesApp
        End Get
    End Property

    Public ReadOnly Property CurrentTrack() As IITTrack
        Get
            Try
                Return m_iTunesApp.CurrentTrack
            Catch ex As Exception
                ' Any failure, including one after Dispose, gives Nothing instead of an exception.
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property NextTrackToPlay() As IITTrack
        Get
            Try
                ' A rethrown failure also becomes Nothing here, so callers can't tell an error
                ' from being at the last track.
                Return GetNextTrackToPlay()
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

End Class
