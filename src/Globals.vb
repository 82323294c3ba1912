''' <summary>
''' Shared process-wide state and helpers: counters and flags held as module fields, zero-padding
''' for numbers, a recursive file search and an append-only text log. GetAllFiles walks a directory
''' tree, filters files by one or more patterns separated by ";", and skips paths containing "ystem
''' volume". Log writes timestamped lines to LOG\log.txt under the application's startup folder,
''' creating the folder on first use.
''' </summary>
Module Globals

    Public PID As Integer = 0
    Public LogPos As Integer
    Public LogFileName As String

    Public LogMarked As Boolean = False

    Public CurrentStep As Integer = 0

    Public PreviousStep As Integer = 0

    Public AlreadyRan As Boolean = False



    ''' <summary>
    ''' Pads with zeros and keeps the last two characters: 7 gives "0007", so "07"; 123 gives
    ''' "00123", so "23".
    ''' </summary>
    Public Function TwoDigits(ByVal n As Object) As String

        Return Microsoft.VisualBasic.Right("000" & n.ToString, 2)



    End Function


    Sub sleep(ByVal m As Integer)

        System.Threading.Thread.Sleep(m)

    End Sub


    ''' <summary>
    ''' The result is Nothing when dirPattern matches the skip text, because Exit Function returns
    ''' the default array value.
    ''' </summary>
    Function GetAllFiles(ByVal dirInfo As String, ByVal dirPattern As String, ByVal filePattern As String, Optional ByVal incdirs As Boolean = True, Optional ByVal doesleep As Boolean = False) As String()

        If LCase(dirPattern) Like "*ystem volume*" Then
            Exit Function
        End If


        ' A start path containing the skip text is searched only at its own level, without
        ' recursion.
        If LCase(dirInfo) Like "*ystem volume*" Then incdirs = False


        Dim incsdirs As Boolean = Not IsNothing(dirPattern)
        Dim incs As Boolean = Not IsNothing(filePattern)
        If (incsdirs AndAlso dirPattern.Length = 0) Then
            dirPattern = "*.*"
        End If
        If (incs AndAlso filePattern.Length = 0) Then
            filePattern = "*.*"
        End If
        Dim al As New ArrayList
        Dim dirs As New ArrayList
        If incs Then
            ' Each pattern is searched separately, so "*.txt;*.log" makes two calls, and a file
            ' matching both patterns is listed twice.
            For Each fi As String In filePattern.Split(";"c)
                If doesleep Then sleep(10)
                al.AddRange(IO.Directory.GetFiles(dirInfo, fi))
            Next
        End If
        If incsdirs Then
            For Each fo As String In IO.Directory.GetDirectories(dirInfo, dirPattern)
                If doesleep Then sleep(10)
                dirs.Add(fo)
            Next
        End If
        ' A Nothing dirPattern means every subdirectory is descended. The recursive call drops
        ' doesleep, so the 10 ms pauses happen only at the top level.
        For Each dir As String In IO.Directory.GetDirectories(dirInfo, If(incsdirs, dirPattern, "*"))
            If incdirs Then
                If doesleep Then System.Threading.Thread.Sleep(10)
                al.AddRange(GetAllFiles(dir, dirPattern, filePattern, True))
            End If
        Next
        Return CType(al.ToArray(GetType(String)), String())



    End Function

    ''' <summary>
    ''' The directory check runs outside the Try, so a failure there propagates to the caller.
    ''' Errors while writing are swallowed.
    ''' </summary>
    Sub Log(ByVal logMessage As String)


        If Not System.IO.Directory.Exists(Application.StartupPath & "\LOG\") Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\LOG\")

        End If



        Try
            Dim w As System.IO.StreamWriter

            If System.IO.File.Exists(Application.StartupPath & "\LOG\log.txt") Then
                w = System.IO.File.AppendText(Application.StartupPath & "\LOG\log.txt")
            Else
                w = System.IO.File.CreateText(Application.StartupPath & "\LOG\log.txt")
            End If
            ' Write to the file:
            With w
                ' The fraction is tenths of a second: 987 ms gives Int(9.871) = 9. Trim removes
                ' the leading space that Str adds to positive numbers.
                .WriteLine(Microsoft.VisualBasic.Right("0" & Now.Hour.ToString, 2) & ":" & Microsoft.VisualBasic.Right("0" & Now.Minute.ToString, 2) & ":" & Microsoft.VisualBasic.Right("0" & Now.Second.ToString, 2) & "." & Trim(Str(Int((Now.Millisecond + 0.001) / 100))) & "  " & Now.ToShortDateString & ":  " & logMessage)

            End With

            w.Close()
        Catch
        End Try

    End Sub

End Module
