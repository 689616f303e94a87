' Trims three cache folders under the application path (Cache, Temp\Thumbnails and Temp\Videos)
' toward their size limits from the settings, on a separate thread. A folder's size is the sum of
' its top-level file lengths. When that sum exceeds the limit, files last accessed before the
' expiry time are deleted in listing order until the deleted total passes the excess.
Imports System.IO
Module mdlCache
    Public Sub ClearCache()
        ' ClearCache returns before trimming finishes.
        Dim cacheThread As New Threading.Thread(AddressOf clearCacheStart)
        cacheThread.Start()
    End Sub

    Private Sub clearCacheStart()
        Dim AppPath As String = GetAppPath()
        Dim pageCache As String = Path.Combine(AppPath, "Cache")
        trimCacheFolder(pageCache, ProjectSettings.Settings.maxPageCacheSize)


        Dim tempFolder As String = Path.Combine(AppPath, "Temp")
        Dim thumbCache As String = Path.Combine(tempFolder, "Thumbnails")
        trimCacheFolder(thumbCache, ProjectSettings.Settings.maxThumbnailCacheSize)

        Dim videoCache As String = Path.Combine(tempFolder, "Videos")
        trimCacheFolder(videoCache, ProjectSettings.Settings.maxVideoCacheSize)

    End Sub

    Private Sub trimCacheFolder(ByVal folderPath As String, ByVal MaxSizeMB As Integer)
        Dim folderSize As Decimal
        Dim MaxSizeBytes As Decimal

        ' The multiplication is done in Integer before widening, so the limit must stay below
        ' 2,097,152 MB; 50 MB gives 51,200 KB and then 52,428,800 bytes.
        Dim MaxSizeKB As Decimal = MaxSizeMB * 1024
        MaxSizeBytes = MaxSizeKB * 1024


        folderSize = getDirectorySize(folderPath)

        If folderSize > MaxSizeBytes Then
            Dim sizeToDelete As Decimal = folderSize - MaxSizeBytes
            Dim TotalDeleted As Decimal = 0
            'find a file to delete
            Dim diCache As New System.IO.DirectoryInfo(folderPath)

            Dim afiCache As System.IO.FileInfo() = diCache.GetFiles("*", IO.SearchOption.TopDirectoryOnly)
            Dim fiCache As System.IO.FileInfo
            Dim filesize As Decimal = 0

            Dim maxTime As New TimeSpan(0, 0, ProjectSettings.Settings.CacheExpireMinutes, 0)
            For Each fiCache In afiCache
                ' Files accessed within CacheExpireMinutes are kept even if the folder stays over
                ' its limit.
                If Now - fiCache.LastAccessTime > maxTime Then
                    filesize = fiCache.Length
                    Try
                        ' A file that cannot be deleted is skipped and not counted.
                        fiCache.Delete()
                        TotalDeleted += filesize
                        ' With 60 MB in a 50 MB folder, the excess is 10 MB; deleting 4 MB and
                        ' then 7 MB reaches 11 MB and stops, while exactly 10 MB would continue.
                        If TotalDeleted > sizeToDelete Then
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If
    End Sub

    Private Function getDirectorySize(ByVal folderPath As String) As Decimal
        Dim tempSize As Decimal = 0

        Dim diCache As New System.IO.DirectoryInfo(folderPath)
        ' Only top-level files are counted, matching the files that the trim loop may delete.
        Dim afiCache As System.IO.FileInfo() = diCache.GetFiles()
        Dim fiCache As System.IO.FileInfo

        For Each fiCache In afiCache
            tempSize += fiCache.Length
        Next

        getDirectorySize = tempSize
    End Function
End Module
