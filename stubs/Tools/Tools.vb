' Stand-in for the Windows command-line tools that PellaVik runs from its program folder. It is one
' program, copied there under each tool's name (Tools.targets); its own file name tells it which
' tool it is. Each turns the Windows paths in its arguments into this machine's paths, then:
'   ffmpeg.exe            hands on to Debian's ffmpeg, speaking the older ffmpeg's options and output
'   dvdauthor.exe         hands on to Debian's dvdauthor
'   mkisofs.exe           hands on to Debian's genisoimage
'   dvd+rw-mediainfo.exe  stands in for the DVD writer's media report; the drive is a folder, and
'                         the media is blank while that folder is empty or missing
'   growisofs.exe         stands in for the DVD writer: copies the DVD-Video folder onto the drive's
'                         folder, printing its progress
Imports System.IO
Imports System.Text.RegularExpressions

Module Tools

    Function Main(ByVal Args() As String) As Integer
        Dim Arguments As New List(Of String)
        For Each Arg As String In Args
            Arguments.Add(LocalPath(Arg))
        Next
        Select Case LCase(Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location))
            Case "ffmpeg"
                Return Ffmpeg(Arguments)
            Case "dvdauthor"
                Return DvdAuthor(Arguments)
            Case "mkisofs"
                Return Run(StartInfo("genisoimage", Arguments))
            Case "dvd+rw-mediainfo"
                Return MediaInfo(Arguments(0))
            Case "growisofs"
                Return Growisofs(Arguments(Arguments.IndexOf("-Z") + 1), Arguments(Arguments.Count - 1))
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' Backslashes become slashes, and each part of the path that exists on disk in another case
    ''' takes that case, so "\TEMP\" finds the folder temp. Arguments without a backslash stay.
    ''' </summary>
    Function LocalPath(ByVal Arg As String) As String
        If InStr(Arg, "\") = 0 Then Return Arg
        Dim Parts() As String = Arg.Replace("\", "/").Split("/"c)
        Dim Result As String = Parts(0)
        For i As Integer = 1 To Parts.Length - 1
            Dim Folder As String = If(Result = "", "/", Result)
            If Directory.Exists(Folder) Then
                Dim Names As String() = Directory.GetFileSystemEntries(Folder).Select(Function(Entry) Path.GetFileName(Entry)).ToArray()
                If Not Names.Contains(Parts(i)) Then
                    Parts(i) = If(Names.FirstOrDefault(Function(Name) String.Equals(Name, Parts(i), StringComparison.OrdinalIgnoreCase)), Parts(i))
                End If
            End If
            Result = Result & "/" & Parts(i)
        Next
        Return Result
    End Function

    Function StartInfo(ByVal Program As String, ByVal Arguments As List(Of String)) As ProcessStartInfo
        ' Mono splits the argument string as a POSIX shell does.
        Dim Quoted As IEnumerable(Of String) = Arguments.Select(Function(Arg) "'" & Arg.Replace("'", "'\''") & "'")
        Dim Info As New ProcessStartInfo(Program, String.Join(" ", Quoted))
        Info.UseShellExecute = False
        Return Info
    End Function

    Function Run(ByVal Info As ProcessStartInfo) As Integer
        Dim Proc As Process = Process.Start(Info)
        Proc.WaitForExit()
        Return Proc.ExitCode
    End Function

    ''' <summary>
    ''' The older dvdauthor took NTSC where no format was given, as for -T, and read a resolution in
    ''' -v, such as 720xfull, which Debian's cannot parse; it finds the resolution in the stream.
    ''' </summary>
    Function DvdAuthor(ByVal Arguments As List(Of String)) As Integer
        For i As Integer = 1 To Arguments.Count - 1
            If Arguments(i - 1) = "-v" Then Arguments(i) = String.Join("+", Arguments(i).Split("+"c).Where(Function(O) Not O Like "#*x*"))
        Next
        Dim Info As ProcessStartInfo = StartInfo("dvdauthor", Arguments)
        Info.EnvironmentVariables("VIDEO_FORMAT") = "NTSC"
        Return Run(Info)
    End Function

    ''' <summary>
    ''' The older ffmpeg scaled to -s, cropped by -croptop, -cropbottom, -cropleft and -cropright,
    ''' then padded by -padtop and -padbottom; these become one -vf chain. -b is the video bitrate
    ''' and -sameq keeps the quality of the source.
    ''' </summary>
    Function Ffmpeg(ByVal Arguments As List(Of String)) As Integer
        Dim Options As New Dictionary(Of String, String)
        Dim Rest As New List(Of String) From {"-nostdin"}
        Dim i As Integer = 0
        While i < Arguments.Count
            Select Case Arguments(i)
                Case "-s", "-croptop", "-cropbottom", "-cropleft", "-cropright", "-padtop", "-padbottom"
                    Options(Arguments(i)) = Arguments(i + 1)
                    i += 1
                Case "-b"
                    Rest.Add("-b:v")
                Case "-sameq"
                    Rest.AddRange({"-q:v", "2"})
                Case Else
                    Rest.Add(Arguments(i))
            End Select
            i += 1
        End While
        Dim Opt As Func(Of String, String) = Function(Name) If(Options.ContainsKey(Name), Options(Name), "0")
        Dim Filters As New List(Of String)
        If Options.ContainsKey("-s") Then Filters.Add("scale=" & Options("-s").Replace("x", ":"))
        If Options.ContainsKey("-croptop") Then Filters.Add(String.Format("crop=iw-{0}-{1}:ih-{2}-{3}:{0}:{2}", Opt("-cropleft"), Opt("-cropright"), Opt("-croptop"), Opt("-cropbottom")))
        If Options.ContainsKey("-padtop") Then Filters.Add(String.Format("pad=iw:ih+{0}+{1}:0:{0}", Opt("-padtop"), Opt("-padbottom")))
        If Filters.Count > 0 Then Rest.InsertRange(Rest.Count - 1, {"-vf", String.Join(",", Filters)})

        Dim Info As ProcessStartInfo = StartInfo("ffmpeg", Rest)
        Info.RedirectStandardError = True
        Dim Proc As Process = Process.Start(Info)
        Dim Line As New Text.StringBuilder
        Do
            Dim c As Integer = Proc.StandardError.Read()
            If c = -1 OrElse c = 10 OrElse c = 13 Then
                Console.Error.Write(OlderOutput(Line.ToString) & If(c = -1, "", ChrW(c)))
                Line.Clear()
                If c = -1 Then Exit Do
            Else
                Line.Append(ChrW(c))
            End If
        Loop
        Proc.WaitForExit()
        Return Proc.ExitCode
    End Function

    ''' <summary>
    ''' The older ffmpeg gave time= in seconds, and its stream summary had no codec tag such as
    ''' "(avc1 / 0x31637661)", whose digits around the x PellaVik would take for the frame size.
    ''' </summary>
    Function OlderOutput(ByVal Line As String) As String
        Line = Regex.Replace(Line, " \([^()]* / 0x[0-9A-Fa-f]+\)", "").Replace("time=N/A", "time=0.00")
        Return Regex.Replace(Line, "time=(-?)(\d+):(\d+):(\d+)\.", Function(M) "time=" & M.Groups(1).Value & (CInt(M.Groups(2).Value) * 3600 + CInt(M.Groups(3).Value) * 60 + CInt(M.Groups(4).Value)).ToString & ".")
    End Function

    Function IsBlank(ByVal Drive As String) As Boolean
        Return Not Directory.Exists(Drive) OrElse Directory.GetFileSystemEntries(Drive).Length = 0
    End Function

    ''' <summary>The report of a single layer DVD-R, in lines ending in CR LF.</summary>
    Function MediaInfo(ByVal Drive As String) As Integer
        Console.Write(" Mounted Media:         11h, DVD-R Sequential" & vbCrLf &
                      " Write Speed #0:        16.0x1385=22160KB/s" & vbCrLf &
                      " Write Speed #1:        8.0x1385=11080KB/s" & vbCrLf &
                      " Write Speed #2:        2.4x1385=3324KB/s" & vbCrLf &
                      " Disc status:           " & If(IsBlank(Drive), "blank", "complete") & vbCrLf)
        Return 0
    End Function

    ''' <summary>
    ''' Writes the folder Source onto the drive's folder, with a "NN.N% done, estimate finish" line
    ''' for each percent written.
    ''' </summary>
    Function Growisofs(ByVal Drive As String, ByVal Source As String) As Integer
        If Not Directory.Exists(Source) Then
            Console.Error.WriteLine(":-( " & Source & ": no such directory")
            Return 1
        End If
        For Each Folder As String In Directory.GetDirectories(Source, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(Path.Combine(Drive, Folder.Substring(Source.Length + 1)))
        Next
        Dim Files() As String = Directory.GetFiles(Source, "*", SearchOption.AllDirectories)
        Dim Total As Long = Math.Max(1, Files.Sum(Function(F) New FileInfo(F).Length))
        Dim Written As Long = 0
        Dim Shown As Integer = 0
        Dim Buffer(65535) As Byte
        For Each F As String In Files
            Using Input As FileStream = File.OpenRead(F), Output As FileStream = File.Create(Path.Combine(Drive, F.Substring(Source.Length + 1)))
                Dim n As Integer = Input.Read(Buffer, 0, Buffer.Length)
                While n > 0
                    Output.Write(Buffer, 0, n)
                    Written += n
                    While Shown < 100 * Written \ Total
                        Shown += 1
                        Console.Error.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0,5:0.0}% done, estimate finish {1:ddd MMM d HH:mm:ss yyyy}", Shown, Now))
                        Threading.Thread.Sleep(120)
                    End While
                    n = Input.Read(Buffer, 0, Buffer.Length)
                End While
            End Using
        Next
        Return 0
    End Function

End Module
