''' <summary>
''' Holds the encoding profiles and builds the command lines for mplayer, ffmpeg and mencoder.
''' Profiles live in one ArrayList that is loaded once from profiles.xml in the application folder.
''' If reading fails, four default profiles are generated, written to that file and used instead.
''' getProfile and GetProfileList both call LoadProfiles first, so callers need no separate load
''' step. The argument builders take a profile's template strings and replace the bracketed
''' placeholders with the caller's paths, title and format.
''' </summary>
Public Module mdlSettings
    Private p_AppPath As String
    Private listOfProfiles As New ArrayList
    Private profilePath As String = "profiles.xml"
    ''' <summary>
    ''' Template for the identify run started by clsIdentify. The quotes around [INPUT_FILE] keep a
    ''' path with spaces as one argument.
    ''' </summary>
    Private p_generalMplayerArgs As String = "-frames 0 -vo completelyrandomthing -ao null -identify ""[INPUT_FILE]"""

    ''' <summary>
    ''' ffMpegArgs is the single-step ffmpeg template. stepMencoderArgs and stepFfMpegArgs are the
    ''' first and second templates of a two-step encode. fileExt is the output extension without a
    ''' dot.
    ''' </summary>
    Public Structure EncoderProfile
        Public internalName As String
        Public DisplayName As String
        Public ffMpegArgs As String
        Public stepMencoderArgs As String
        Public stepFfMpegArgs As String
        Public fileExt As String
        Public Sub New(ByVal pInternal As String, ByVal pName As String, ByVal pffmpegArgs As String, ByVal pStep1MencoderArgs As String, ByVal pStep2FFMpegArgs As String, ByVal pFileExt As String)
            internalName = pInternal
            DisplayName = pName
            stepMencoderArgs = pStep1MencoderArgs
            stepFfMpegArgs = pStep2FFMpegArgs
            ffMpegArgs = pffmpegArgs
            fileExt = pFileExt
        End Sub
        Public Function ToString()
            ' Produces "internalName;DisplayName" on the first line, then each template and the
            ' extension on its own line.
            Return internalName & ";" & DisplayName & vbCrLf & ffMpegArgs & vbCrLf & _
                stepMencoderArgs & vbCrLf & stepFfMpegArgs & vbCrLf & fileExt
        End Function
    End Structure

    ''' <summary>
    ''' Returns the first profile whose internalName matches, otherwise the first profile. An
    ''' empty list makes Item(0) throw.
    ''' </summary>
    Public Function getProfile(ByVal internalProfName As String) As EncoderProfile
        LoadProfiles()
        For Each CurProfile As EncoderProfile In listOfProfiles
            If CurProfile.internalName = internalProfName Then
                Return CurProfile
            End If
        Next
        Return listOfProfiles.Item(0)
    End Function

    Public Function GetProfileList() As ArrayList
        LoadProfiles()
        Return listOfProfiles
    End Function
    Public Sub GenerateProfiles()

        Dim NewProf As New EncoderProfile
        ' The serializer is told about EncoderProfile as an extra type because the ArrayList holds
        ' Object and could not write the structures otherwise.
        Dim Extr(0) As Type
        Extr(0) = NewProf.GetType
        Dim s As New Xml.Serialization.XmlSerializer(listOfProfiles.GetType, Extr)
        Dim writer As IO.TextWriter

        ' Clearing first means the list and the file hold exactly the four defaults below, and
        ' anything loaded earlier is discarded.
        listOfProfiles.Clear()
        'iPod Video 320x240 4:3
        NewProf = New EncoderProfile("default,mpeg4,4:3", "iPod Video 320x240 4:3 Mpeg-4 Default", "-y  -r 30 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec xvid -s 320x240 -b 768 -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"""[INPUT_FILE]"" -ofps 25.00 -mc 0 -v -vf scale=320:240,harddup -oac mp3lame -ovc lavc -lavcopts acodec=aac:abitrate=128:vcodec=mpeg4:vbitrate=600:mbd=2:cmp=2:subcmp=2:trell=yes:v4mv=yes:aic=2:vglobal=1:aglobal=1 -ffourcc mp4v -srate 48000 -af resample=48000:1:0 -info name=""[TITLE]"" -o ""[OUTPUT_FILE]""", _
"-y -r 25 -async 1 -ar 48000 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec copy -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"mp4")
        listOfProfiles.Add(NewProf)
        'iPod Video 640x480 4:3
        NewProf = New EncoderProfile("default,mpeg4,640x480,4:3", "iPod Video 640x480 4:3 Mpeg-4 Default", "-y  -r 30 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec xvid -s 640x480 -b 768 -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"""[INPUT_FILE]"" -ofps 25.00 -mc 0 -v -vf scale=640:480,harddup -oac mp3lame -ovc lavc -lavcopts acodec=aac:abitrate=128:vcodec=mpeg4:vbitrate=600:mbd=2:cmp=2:subcmp=2:trell=yes:v4mv=yes:aic=2:vglobal=1:aglobal=1 -ffourcc mp4v -srate 48000 -af resample=48000:1:0 -info name=""[TITLE]"" -o ""[OUTPUT_FILE]""", _
"-y -r 25 -async 1 -ar 48000 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec copy -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"mp4")
        listOfProfiles.Add(NewProf)
        'iPod Video 320x180 16:9
        NewProf = New EncoderProfile("default,mpeg4,16:9", "iPod Video 320x180 16:9 Mpeg-4", "-y  -r 30 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec xvid -s 320x180 -b 768 -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"""[INPUT_FILE]"" -ofps 25.00 -mc 0 -v -vf scale=320:180,harddup -oac mp3lame -ovc lavc -lavcopts acodec=aac:abitrate=128:vcodec=mpeg4:vbitrate=600:mbd=2:cmp=2:subcmp=2:trell=yes:v4mv=yes:aic=2:vglobal=1:aglobal=1 -ffourcc mp4v -srate 48000 -af resample=48000:1:0 -info name=""[TITLE]"" -o ""[OUTPUT_FILE]""", _
"-y -r 25 -async 1 -ar 48000 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec copy -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"mp4")
        listOfProfiles.Add(NewProf)
        'iPod Video 640x360 16:9
        NewProf = New EncoderProfile("default,mpeg4,640x360,16:9", "iPod Video 640x360 16:9 Mpeg-4", "-y  -r 30 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec xvid -s 640x360 -b 768 -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"""[INPUT_FILE]"" -ofps 25.00 -mc 0 -v -vf scale=640:360,harddup -oac mp3lame -ovc lavc -lavcopts acodec=aac:abitrate=128:vcodec=mpeg4:vbitrate=600:mbd=2:cmp=2:subcmp=2:trell=yes:v4mv=yes:aic=2:vglobal=1:aglobal=1 -ffourcc mp4v -srate 48000 -af resample=48000:1:0 -info name=""[TITLE]"" -o ""[OUTPUT_FILE]""", _
"-y -r 25 -async 1 -ar 48000 -i ""[INPUT_FILE]"" -title ""[TITLE]"" -vol 256 -vcodec copy -acodec aac -ac 2 -ab 96 -f mp4 ""[OUTPUT_FILE]""", _
"mp4")
        listOfProfiles.Add(NewProf)

        ' Uses the current profilePath. That is the full application-folder path once LoadProfiles
        ' has run; otherwise it is the bare relative name, which resolves against the current
        ' directory.
        writer = New IO.StreamWriter(profilePath)
        s.Serialize(writer, listOfProfiles)
        writer.Close()
    End Sub

    Public Sub LoadProfiles()
        ' Static keeps the flag across calls, so the file is read at most once per process. The
        ' path is still recomputed before the check.
        Static inited As Boolean = False
        profilePath = IO.Path.Combine(GetAppPath, "profiles.xml")
        If inited Then Exit Sub
        Try
            Dim NewProf As New EncoderProfile
            Dim Extr(0) As Type
            Extr(0) = NewProf.GetType
            Dim s As New Xml.Serialization.XmlSerializer(listOfProfiles.GetType, Extr)
            listOfProfiles.Clear()

            Using reader As IO.TextReader = New IO.StreamReader(profilePath)
                ' Deserialize returns a new ArrayList, which replaces the instance rather than
                ' filling the cleared one.
                listOfProfiles = CType(s.Deserialize(reader), ArrayList)
            End Using
        Catch ex As Exception
            ' Any failure here replaces the list with the defaults, whether the file is missing,
            ' the XML is unreadable or the root type is wrong.
            GenerateProfiles()  'Create the serialized output, in case it doesn't exist
        Finally
            ' This is set in Finally, so later calls do not retry loading even if GenerateProfiles
            ' throws.
            inited = True
        End Try
    End Sub

    Public Function getMplayerArgs(ByVal inputfile As String) As String
        Return p_generalMplayerArgs.Replace("[INPUT_FILE]", inputfile)
    End Function

    Public Function GetffMpegArgs(ByVal CurP As EncoderProfile, ByVal inputFile As String, ByVal title As String, ByVal outFile As String, ByVal format As String, Optional ByVal StepEncode As Boolean = False) As String
        Dim tempFF As String
        ' In the default profiles, the second-step template copies the video from the mencoder
        ' step (-vcodec copy) and re-encodes only the audio.
        If StepEncode Then
            tempFF = CurP.stepFfMpegArgs
        Else
            tempFF = CurP.ffMpegArgs
        End If

        tempFF = tempFF.Replace("[INPUT_FILE]", inputFile)
        tempFF = tempFF.Replace("[OUTPUT_FILE]", outFile)
        tempFF = tempFF.Replace("[TITLE]", title)
        ' For format "avi" this inserts "-f avi", and an empty format removes the placeholder.
        ' None of the generated default templates contain [FORMAT_COMMAND].
        If format <> "" Then
            format = "-f " & format
        Else
            format = ""
        End If
        tempFF = tempFF.Replace("[FORMAT_COMMAND]", format)
        Return tempFF
    End Function

    Public Function GetMencoderArgs(ByVal curP As EncoderProfile, ByVal inputFile As String, ByVal title As String, ByVal outFile As String) As String
        ' Builds the first step of a two-step encode. It uses the same placeholders as the ffmpeg
        ' builder, except that no format is substituted.
        Dim tempM As String = curP.stepMencoderArgs
        tempM = tempM.Replace("[INPUT_FILE]", inputFile)
        tempM = tempM.Replace("[OUTPUT_FILE]", outFile)
        tempM = tempM.Replace("[TITLE]", title)
        Return tempM
    End Function


End Module
