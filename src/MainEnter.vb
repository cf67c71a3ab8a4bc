''' <summary>
''' Reads the file named on the command line, or a fixed default path when none is given, and
''' removes every carriage-return byte (13). It then rewrites the same file with the bytes that
''' remain. Main calls MyMyFunction and turns its returned string into the exit code. Inside
''' MyMyFunction, Errorinfo is set before each step so the Catch can report the last step reached.
''' </summary>
Public Class MainEnter
    Function Function0() As String
        ' Concatenating "1" with the number 1 gives the string "11".
        Return Convert.ToString("1" & 1)
    End Function
    Public Shared Function Main(ByVal CmdArgs() As String) As Integer
        ' MyMyFunction reads the raw command line itself through Command, so CmdArgs is not passed
        ' on.
        Dim A1txt As String = MyMyFunction("")
        ' Like "1*" matches any string whose first character is "1", so the exit code is 0 only in
        ' that case.
        If A1txt Like "1*" Then
            Return 0
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Removes every carriage-return byte from the file named on the command line and rewrites it
    ''' in place. Returns "" when it finishes or stops early, or "+16=(step)" followed by the
    ''' exception text, which it also prints, when a step throws.
    ''' </summary>
    Public Shared Function MyMyFunction(ByVal H调试类型 As String) As String
        Dim Errorinfo As Integer = 0
        Dim Command1 As String = ""
        Dim msg As String = ""
        Dim Command2 As String = ""
        Dim File_full_Name As String
        Dim ByteaAll_Read() As Byte
        Dim ByteaAll_Write() As Byte

        Dim Write_File_full_Name As String
        Dim long_i0 As Integer
        Dim long_CountCR As Integer
        Dim long_CountKeep As Integer
        Dim bytenow As Byte
        Dim long_writecount As Integer
        Dim long_byteall As Integer
        Dim byte_CR As Byte

        Try
            Errorinfo = 101
            ' Command gives all argument text after the program name as one string, so a path
            ' containing spaces arrives whole rather than split.
            Command1 = Trim(Command)
            Errorinfo = 102
            ' Stripping Chr(34) turns a quoted argument such as "C:\my dir\a.sh" into a plain
            ' path; the Trim then drops spaces that sat inside the quotes.
            Command2 = Trim(Replace(Command1, Chr(34), ""))
            File_full_Name = Trim(Replace(Command2, Chr(34), ""))
            If File_full_Name = "" Then
                Console.WriteLine("(.110.=.a1dos2unix.exe+MainEnter+MyMyFunction.),Command2=" & Command2)
                File_full_Name = "c:\a\1.sh"
                Console.WriteLine("(.120.=.a1dos2unix.exe+MainEnter+MyMyFunction.),File911=" & File_full_Name)
            Else
            End If
            Errorinfo = 150
            If System.IO.File.Exists(File_full_Name) = False Then
                Errorinfo = 310
                Console.WriteLine("(.310.=.a1dos2unix.exe+MainEnter+MyMyFunction.),error,File.Not.Exists,File911=" & File_full_Name)
                Errorinfo = 315
                ' Exit Try leaves msg as "", so a missing file is only printed and not reported as
                ' an exception.
                Exit Try
            Else
                Errorinfo = 320
                Console.WriteLine("(.320.=.a1dos2unix.exe+MainEnter+MyMyFunction.),ok,File.Exists,File911=" & File_full_Name)
            End If


            Errorinfo = 330
            ByteaAll_Read = My.Computer.FileSystem.ReadAllBytes(File_full_Name)
            Write_File_full_Name = File_full_Name

            Errorinfo = 350
            Console.WriteLine("(.360.=.a1dos2unix.exe+MainEnter+MyMyFunction.),write_File_full_Name=" & Write_File_full_Name)

            Errorinfo = 360

            long_byteall = ByteaAll_Read.Length()
            ' An empty file is left untouched and the function returns "".
            If long_byteall = 0 Then
                Errorinfo = 366
                Exit Try
            Else
            End If


            long_CountCR = 0
            byte_CR = 13
            ' The first pass only counts CR bytes so the output array can be sized exactly. For
            ' example, a, CR, LF, b is 4 bytes with 1 CR, so 3 bytes are kept.
            For long_i0 = 0 To (long_byteall - 1)
                bytenow = ByteaAll_Read(long_i0)
                If bytenow = byte_CR Then
                    long_CountCR = long_CountCR + 1
                End If
            Next long_i0
            long_CountKeep = (long_byteall - long_CountCR)
            Console.WriteLine("(.610.=.a1dos2unix.exe+MainEnter+MyMyFunction.)count1=" & long_byteall)
            Console.WriteLine("(.620.=.a1dos2unix.exe+MainEnter+MyMyFunction.)/r.count2=" & long_CountCR)
            Console.WriteLine("(.630.=.a1dos2unix.exe+MainEnter+MyMyFunction.)count3=" & long_CountKeep)
            ' A file made only of CR bytes is truncated to zero length by File.Create, which
            ' avoids a ReDim with an upper bound of -1.
            If long_CountKeep = 0 Then
                Errorinfo = 650
                Dim writefile As System.IO.FileStream = System.IO.File.Create(Write_File_full_Name)
                writefile.Close()
                Errorinfo = 660
                Exit Try
            End If
            long_writecount = 0
            ' ReDim takes the upper bound, so this makes exactly long_CountKeep elements.
            ReDim ByteaAll_Write(long_CountKeep - 1)
            Errorinfo = 710
            For long_i0 = 0 To (long_byteall - 1)
                Errorinfo = 720
                bytenow = ByteaAll_Read(long_i0)
                Errorinfo = 730
                If bytenow <> byte_CR Then
                    ' The counter is increased before the store, so index long_writecount - 1 is
                    ' always the next free slot.
                    long_writecount = long_writecount + 1
                    Errorinfo = 750
                    ByteaAll_Write(long_writecount - 1) = bytenow
                    Errorinfo = 760
                End If
            Next long_i0


            Errorinfo = 810
            ' The two passes must agree on the number of kept bytes, or nothing is written.
            If long_CountKeep = long_writecount Then
            Else
                Errorinfo = 820
                Console.WriteLine("(.820.=.a1dos2unix.exe+MainEnter+MyMyFunction.),error,count3<>writecount," & long_CountKeep & "," & long_writecount)
                Errorinfo = 830
                Exit Try
            End If


            Errorinfo = 850
            If System.IO.File.Exists(Write_File_full_Name) Then
                Errorinfo = 861
                System.IO.File.Delete(Write_File_full_Name)
                Errorinfo = 865

            Else
            End If
            Errorinfo = 870
            ' The file is deleted first and then written with append set to False, so the output
            ' fully replaces the original.
            My.Computer.FileSystem.WriteAllBytes(Write_File_full_Name, ByteaAll_Write, False)
            Errorinfo = 880
            Console.WriteLine("(.880.=.a1dos2unix.exe+MainEnter+MyMyFunction.)ok,writecount=" & long_writecount)
            Errorinfo = 885
            ' Command1 still holds any quotes, so this pause happens when there was no argument or
            ' when an unquoted existing path was given.
            If Command1 = "" Or System.IO.File.Exists(Command1) = True Then
                Console.WriteLine("(.890.=.a1dos2unix.exe+MainEnter+MyMyFunction.)Console.ReadKey(),Command$=" & Trim(Command))
                Console.ReadKey()
            Else
            End If
        Catch ex As Exception
            ' A failure yields text such as "+16=(730)" followed by the exception's ToString
            ' output.
            msg = "+16=(" & Errorinfo & ")" & ex.ToString
            Console.WriteLine(msg)
        End Try
        Return msg

    End Function

End Class
