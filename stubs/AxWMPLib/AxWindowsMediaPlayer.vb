' Stand-in for Windows Media Player's ActiveX wrapper (AxWMPLib): there is no COM here. It keeps
' the playlist and lists its file names so a user can see what would play. It plays nothing.
Namespace AxWMPLib

    Public Class AxWindowsMediaPlayer
        Inherits ListBox

        Public ReadOnly Property currentPlaylist As Playlist
            Get
                Return New Playlist(Me.Items)
            End Get
        End Property

        Public Function newMedia(ByVal url As String) As Media
            Return New Media(url)
        End Function

    End Class

    Public Class Playlist

        Private ReadOnly _items As ListBox.ObjectCollection

        Friend Sub New(ByVal items As ListBox.ObjectCollection)
            _items = items
        End Sub

        Public Sub clear()
            _items.Clear()
        End Sub

        Public Sub appendItem(ByVal item As Media)
            _items.Add(item)
        End Sub

    End Class

    Public Class Media

        Public ReadOnly Property sourceURL As String

        Friend Sub New(ByVal url As String)
            sourceURL = url
        End Sub

        Public Overrides Function ToString() As String
            Return IO.Path.GetFileName(sourceURL)
        End Function

    End Class

End Namespace
