' Stand-in for iTunes' automation object ("iTunes.Application"), which VideoOutput starts with CreateObject to add a
' finished video to the library: iTunes can't be had here, so each added file is recorded, a line each, in
' iTunesLibrary.txt in the application folder.
<ProgId("iTunes.Application")>
Public Class iTunesApplication
    Public ReadOnly Property LibraryPlaylist() As Playlist
        Get
            Return New Playlist
        End Get
    End Property

    Public Class Playlist
        Public Sub AddFile(ByVal filePath As String)
            IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iTunesLibrary.txt"), filePath & Environment.NewLine)
        End Sub
    End Class
End Class
