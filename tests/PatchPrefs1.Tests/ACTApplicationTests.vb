Imports System.IO
Imports Microsoft.Win32
Imports Xunit

' The tests share the registry, the processes and the display: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Checks what ACTApplication reports from real machine state: the installed version, read from the
''' InstallPath value under HKLM and the files in that folder, and whether an act7.exe of this user
''' is running. Each test makes its own temporary folder, key or process and removes it in Finally.
''' </summary>
Public Class ACTApplicationTests
    Private Const cInstallKey As String = "SOFTWARE\ACT\Install"

    <Fact>
    Public Sub VersionIsTheFileVersionOfTheInstalledUIDll()
        ' Starts from a machine without HKLM\SOFTWARE\ACT\Install.
        Assert.Equal("Nicht installiert", New ACTApplication().Version)

        Dim sFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sFolder)
        Try
            ' With the key pointing at an empty folder, IsInstalled must still be False, so the
            ' key alone is not enough.
            Registry.LocalMachine.CreateSubKey(cInstallKey).SetValue("InstallPath", sFolder)
            Assert.False(New ACTApplication().IsInstalled())

            ' On a case-sensitive file system these are two separate files, so the DLL is present
            ' under either spelling.
            For Each sName As String In {"act.ui.dll", "ACT.UI.dll"}
                File.Copy(GetType(ACTApplicationTests).Assembly.Location, Path.Combine(sFolder, sName))
            Next
            Dim oACTApplication As New ACTApplication
            Assert.True(oACTApplication.IsInstalled())
            ' The expected version is the file version of this test assembly, since that is what
            ' was copied.
            Assert.Equal("1.2.3.4", oACTApplication.Version)
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(cInstallKey)
            Directory.Delete(sFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub IsACTRunningWhileAnAct7ExeOfThisUserRuns()
        Assert.False(New ACTApplication().IsACTRunning())

        Dim sFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sFolder)
        ' A copy of sleep named act7.exe runs for 60 seconds under the name act7.exe in /proc
        ' comm.
        File.Copy("/bin/sleep", Path.Combine(sFolder, "act7.exe"))
        Dim oProcess As Process = Process.Start(New ProcessStartInfo(Path.Combine(sFolder, "act7.exe"), "60") With {.UseShellExecute = False})
        Try
            ' Start can return before the child has become act7.exe.
            Threading.SpinWait.SpinUntil(Function() File.ReadAllText("/proc/" & oProcess.Id & "/comm").StartsWith("act7.exe"), 5000)
            Assert.True(New ACTApplication().IsACTRunning())
        Finally
            oProcess.Kill()
            oProcess.WaitForExit()
            Directory.Delete(sFolder, True)
        End Try
    End Sub
End Class
