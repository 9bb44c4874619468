' Processes, running a program, host, system facts, volume label and the DirectX version.
Public Class SystemTests

    ''' <summary>
    ''' A fresh instance for each test, as xUnit creates one per test.
    ''' </summary>
    Private ReadOnly Library As New DBP_NETLIB.DBP_NETLIB

    <Fact>
    Sub ProcessesAreFoundByExeName()
        Dim Current As Process = Process.GetCurrentProcess()
        ' The name is passed upper-cased and with ".exe" added, so the lookup is expected to
        ' ignore case and the extension. An unknown name gives 0.
        Assert.Equal(Current.Id, Library.gen_GetPID(UCase(Current.ProcessName) & ".exe"))
        Assert.Equal(0, Library.gen_GetPID("nosuch.exe"))
        Assert.Contains(Current.ProcessName, Split(Library.gen_GetProcessList(), ","))
    End Sub

    <Fact>
    Sub AProgramRunsWithItsArguments()
        Dim Made As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The test polls for up to 5000 ms for the file that touch creates, so it does not depend
        ' on whether the call waits for the program to finish.
        Library.gen_RunApp("touch", Made)
        Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(Made), 5000))
        File.Delete(Made)
    End Sub

    <Fact>
    Sub HostNameAndAddressAreThisMachines()
        Assert.Equal(Net.Dns.GetHostName(), Library.gen_GetLocalName())
        Assert.Contains(Net.IPAddress.Parse(Library.gen_GetLocalIP()), Net.Dns.GetHostAddresses(Net.Dns.GetHostName()))
    End Sub

    <Fact>
    Sub SystemFactsAreMonosAnswers()
        ' Under Mono the library adds a backslash to the system directory.
        Assert.Equal(Environment.SystemDirectory & "\", Library.gen_GetSysDir())
        Assert.Equal(Path.GetTempPath(), Library.gen_GetTempDir())
        Assert.Contains("/", Split(Library.gen_GetLogicalDrives(), ","))
        Assert.Equal(Environment.Version.ToString(), Library.gen_GetNETVer())
    End Sub

    <Fact>
    Sub VolumeLabelIsTheMountedVolumes()
        ' An 8 MiB image is formatted as ext4 labelled GAMEDATA and loop-mounted on a new folder,
        ' so the label has a known value.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim Image As String = Folder & ".img"
        Directory.CreateDirectory(Folder)
        Using Data As FileStream = File.Create(Image)
            Data.SetLength(8 * 1024 * 1024)
        End Using
        Run("mkfs.ext4", "-q -L GAMEDATA " & Image)
        Run("mount", "-o loop " & Image & " " & Folder)
        Try
            Assert.Equal("GAMEDATA", Library.gen_GetVolumeLabel(Folder & "/"))
        Finally
            Run("umount", Folder)
            Directory.Delete(Folder)
            File.Delete(Image)
        End Try
    End Sub

    ''' <summary>
    ''' Waits for each setup command and requires exit code 0, so a failed mkfs or mount fails the
    ''' test at that step.
    ''' </summary>
    Private Shared Sub Run(ByVal Program As String, ByVal Arguments As String)
        Using Started As Process = Process.Start(New ProcessStartInfo(Program, Arguments) With {.UseShellExecute = False})
            Started.WaitForExit()
            Assert.Equal(0, Started.ExitCode)
        End Using
    End Sub

    <Fact>
    Sub DirectXVersionIsReadFromTheRegistry()
        ' Before the key exists the library returns this message. The key is then created and its
        ' string value is expected back unchanged.
        Assert.Equal("A version of DirectX was not found on this machine.", Library.dx_GetVersion())
        Using Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\DirectX")
            Key.SetValue("Version", "4.09.00.0904")
        End Using
        Try
            Assert.Equal("4.09.00.0904", Library.dx_GetVersion())
        Finally
            ' Deleting the whole key tree restores the state the first assertion needs for the
            ' next run.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\DirectX")
        End Try
    End Sub

End Class
