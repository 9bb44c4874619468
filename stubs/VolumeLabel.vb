' Stand-in for the Visual Basic run-time's Dir(PathName, FileAttribute.Volume), which answers "" for
' every volume under Mono. Compiled into the library only off Windows, where the library's call to
' Dir binds to this module before the imported run-time. Reads the label with findmnt (util-linux).
Module VolumeLabel

    Function Dir(ByVal PathName As String, ByVal Attributes As FileAttribute) As String
        Dim Info As New ProcessStartInfo("findmnt", "-n -o LABEL --target """ & PathName & """")
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Using Finder As Process = Process.Start(Info)
            Dir = Finder.StandardOutput.ReadToEnd().Trim()
            Finder.WaitForExit()
        End Using
    End Function

End Module
