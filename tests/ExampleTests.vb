' The example, as a user runs it: typed calls, and a second instance that sees the first.
Public Class ExampleTests

    Private Shared Function StartExample(ByVal Host As String) As Process
        Dim Info As New ProcessStartInfo(Host, """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Example.exe") & """")
        Info.UseShellExecute = False
        Info.RedirectStandardInput = True
        Info.RedirectStandardOutput = True
        Return Process.Start(Info)
    End Function

    Private Shared Function RunExample(ByVal Host As String, ByVal ParamArray Calls() As String) As String()
        Using Example As Process = StartExample(Host)
            For Each Line As String In Calls
                Example.StandardInput.WriteLine(Line)
            Next
            Example.StandardInput.Close()
            Dim Printed() As String = Split(Example.StandardOutput.ReadToEnd().TrimEnd(), vbLf)
            Example.WaitForExit()
            Return Printed
        End Using
    End Function

    <Fact>
    Sub TypedCallsPrintWhatTheyReturnAndErrorsGoOn()
        Dim Printed() As String = RunExample("mono", "str_Mid ""Hello World"", 7, 5", "dt_GetDay", "nosuch", "str_Split ""a,b c"", "","", 0")
        Assert.Equal(4, Printed.Length)
        Assert.Equal("World", Printed(0))
        Assert.Equal(CStr(Today.Day), Printed(1))
        Assert.StartsWith("error: ", Printed(2))
        Assert.Equal("a,b c", Printed(3))
    End Sub

    ' Under Mono another program's process is named after the runtime that runs it (mono-sgen), so
    ' both instances run as a game's own executable would: from a copy of the runtime named Example.
    <Fact>
    Sub ASecondInstanceSeesTheFirst()
        Dim Host As String = Path.Combine(Path.GetTempPath(), "Example")
        File.Copy("/usr/bin/mono-sgen", Host, True)
        Assert.Equal({"False"}, RunExample(Host, "gen_PrevInst"))
        Using First As Process = StartExample(Host)
            First.StandardInput.WriteLine("gen_PrevInst")
            Assert.Equal("False", First.StandardOutput.ReadLine())
            Assert.Equal({"True"}, RunExample(Host, "gen_PrevInst"))
            First.StandardInput.Close()
            First.WaitForExit()
        End Using
        File.Delete(Host)
    End Sub

End Class
