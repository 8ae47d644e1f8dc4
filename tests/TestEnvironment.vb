Imports System.IO
Imports Microsoft.Win32
Imports Xunit

' The programs share one data folder and one registry, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Where the programs keep their files, and how a test starts from a new machine and runs them.
''' </summary>
Public Module TestEnvironment

    ''' <summary>bin/, where the tests stand beside the three programs, without the last slash.</summary>
    Public ReadOnly BinFolder As String = System.Windows.Forms.Application.StartupPath
    Public ReadOnly DataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Lanvozo/Dialer/"
    Public ReadOnly DialerCommand As String = """" & BinFolder & "\AMIDialer.exe"" ""%1"""
    Public ReadOnly DialerIcon As String = BinFolder & "\AMIDialer.exe,0"

    ''' <summary>
    ''' No settings, no saved handlers and no link schemes, in a registry of the tests' own (Mono
    ''' reads MONO_REGISTRY_PATH, and the programs started by a test inherit it). The data folder
    ''' stays, as the getters of Setting and AMIDialer leave it.
    ''' </summary>
    Public Sub Reset()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "dialer-tests-registry"))
        Directory.CreateDirectory(DataFolder)
        File.Delete(DataFolder & "Dialer.ini")
        File.Delete(DataFolder & "Registory.ini")
        Registry.ClassesRoot.DeleteSubKeyTree("callto", False)
        Registry.ClassesRoot.DeleteSubKeyTree("tel", False)
    End Sub

    ''' <summary>Starts a program of bin/ under mono, as the README does.</summary>
    Public Function StartProgram(ByVal exe As String, ByVal arguments As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & BinFolder & "/" & exe & """ " & arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Return Process.Start(info)
    End Function

    Public Sub RunProgram(ByVal exe As String, ByVal arguments As String)
        Using program As Process = StartProgram(exe, arguments)
            program.StandardOutput.ReadToEnd()
            program.WaitForExit()
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    Public Sub SetHandler(ByVal scheme As String, ByVal icon As String, ByVal command As String)
        Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey(scheme & "\DefaultIcon")
            key.SetValue("", icon)
        End Using
        Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey(scheme & "\shell\open\command")
            key.SetValue("", command)
        End Using
    End Sub

    ''' <summary>The default value of a key under HKEY_CLASSES_ROOT, or Nothing where there is no such key.</summary>
    Public Function RegistryValue(ByVal path As String) As String
        Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey(path)
            If key Is Nothing Then Return Nothing
            Return CStr(key.GetValue(""))
        End Using
    End Function

End Module
