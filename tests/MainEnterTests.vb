' Starts the built a1dos2unix.exe under mono, as a user does, on files made in a temp folder.
Public Class MainEnterTests
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Shared Function Run(ByVal Args As String) As String
        Dim Exe As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../../src/bin/Debug/net48/a1dos2unix.exe"))
        Dim Info As New ProcessStartInfo("mono", """" & Exe & """ " & Args)
        Info.RedirectStandardInput = True
        Info.RedirectStandardOutput = True
        Using P As Process = Process.Start(Info)
            ' Closing standard input at once means any read from it by the program sees end of
            ' input instead of blocking the test.
            P.StandardInput.Close()
            ' Output is read to the end before WaitForExit, so a full output pipe cannot stall
            ' both processes.
            Dim Output As String = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Return Output
        End Using
    End Function

    Private Function MakeFile(ByVal Name As String, ByVal Text As String) As String
        Dim File1 As String = Path.Combine(Dir, Name)
        File.WriteAllText(File1, Text)
        Return File1
    End Function

    <Fact>
    Public Sub ConvertRemovesEveryCrAndPausesOnUnquotedPath()
        ' Mixed CRLF and LF endings: the three lines of 7 bytes each end up as 21 bytes, which is
        ' the writecount expected below.
        Dim File1 As String = MakeFile("1.sh", "echo a" & vbCrLf & "echo b" & vbLf & "echo c" & vbCrLf)
        Dim Output As String = Run(File1)
        Assert.Equal("echo a" & vbLf & "echo b" & vbLf & "echo c" & vbLf, File.ReadAllText(File1))
        Assert.Contains("ok,writecount=21", Output)
        Assert.Contains("(.890.=", Output)
    End Sub

    <Fact>
    Public Sub PathWithSpacesIsWholeArgumentAndPausesOnlyUnquoted()
        Dim File1 As String = MakeFile("a b.sh", "x" & vbCrLf)
        ' The path contains a space, so it is wrapped in quotes to reach the program as one
        ' argument.
        Dim Output As String = Run("""" & File1 & """")
        Assert.Equal("x" & vbLf, File.ReadAllText(File1))
        Assert.DoesNotContain("(.890.=", Output)
        ' This rewrites the same file with a CRLF ending, so the unquoted run below has something
        ' to convert.
        MakeFile("a b.sh", "y" & vbCrLf)
        Output = Run(File1)
        Assert.Equal("y" & vbLf, File.ReadAllText(File1))
        Assert.Contains("(.890.=", Output)
    End Sub

    <Fact>
    Public Sub MissingFileNoArgumentOrLockedFileGivesErrorAndWritesNothing()
        Dim File1 As String = Path.Combine(Dir, "none.sh")
        Assert.Contains("(.310.=.a1dos2unix.exe+MainEnter+MyMyFunction.),error,File.Not.Exists,File911=" & File1, Run(File1))
        Assert.False(File.Exists(File1))
        ' With an empty argument, the error names a fixed default path rather than anything in the
        ' temp folder.
        Assert.Contains("error,File.Not.Exists,File911=c:\a\1.sh", Run(""))
        Dim Locked1 As String = MakeFile("locked.sh", "x" & vbCrLf)
        ' The chattr +i call makes the file immutable, so even its owner cannot write it. This
        ' needs the privilege to set that flag.
        Process.Start("chattr", "+i """ & Locked1 & """").WaitForExit()
        Dim Output As String = Run(Locked1)
        ' The flag is cleared before any assert, so a failing test still leaves a deletable file.
        Process.Start("chattr", "-i """ & Locked1 & """").WaitForExit()
        Assert.Contains("+16=(861)System.UnauthorizedAccessException", Output)
        Assert.Equal("x" & vbCrLf, File.ReadAllText(Locked1))
    End Sub

    <Fact>
    Public Sub EmptyFileIsLeftAndOnlyCrFileIsTruncated()
        Dim Empty1 As String = MakeFile("empty.sh", "")
        Assert.DoesNotContain("(.880.=", Run(Empty1))
        Assert.Equal(0, New FileInfo(Empty1).Length)
        ' All three bytes are CR, so removing each one leaves a zero-length file.
        Dim Cr1 As String = MakeFile("cr.sh", vbCr & vbCr & vbCr)
        Run(Cr1)
        Assert.Equal(0, New FileInfo(Cr1).Length)
    End Sub
End Class
