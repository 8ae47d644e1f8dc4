Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading.Tasks
Imports Xunit
Imports Settings = Setting.Common

''' <summary>
''' AMIDialer against the AMI server stand-in (stubs/AMIServer), started on a free local port.
''' </summary>
Public Class DialTests
    Implements IDisposable

    Private Const User As String = "dialer"
    Private Const Secret As String = "s3cret"
    Private ReadOnly server As Process
    Private ReadOnly port As Integer
    ''' <summary>
    ''' The log is named by day of month only, so the file of the day may already hold lines from
    ''' earlier runs; Logged therefore compares lengths rather than reading the whole file.
    ''' </summary>
    Private ReadOnly logFile As String = DataFolder & "log/AMIDialer_" & Now.ToString("dd") & ".log"

    Public Sub New()
        Reset()
        server = StartProgram("AMIServer.exe", "0 " & User & " " & Secret)
        port = CInt(server.StandardOutput.ReadLine().Split(" "c).Last())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.Dispose()
    End Sub

    ''' <summary>What the day's log gained while the action ran.</summary>
    Private Function Logged(ByVal action As Action) As String
        ' With no log file yet, before is 0, and everything the action writes counts as new.
        Dim before As Long = If(File.Exists(logFile), New FileInfo(logFile).Length, 0)
        action()
        Dim bytes As Byte() = File.ReadAllBytes(logFile)
        ' Only the bytes past the old length are decoded, as UTF-8. For example, a 1000-byte log
        ' that grows to 1200 bytes yields the 200 new bytes.
        Return Encoding.UTF8.GetString(bytes, CInt(before), bytes.Length - CInt(before))
    End Function

    <Fact>
    Public Sub LinkIsDialedWithTheSavedSettings()
        Settings.IniSetTelno("SIP/201")
        Settings.IniSetContext("office")
        Settings.IniSetSipip("127.0.0.1")
        Settings.IniSetSipUser(User)
        Settings.IniSetSipPass(Secret)
        Settings.IniSetSipPort(port.ToString())
        Settings.IniSetPrefix("0")
        Settings.IniSetAlertInfo("<urn:alert:tone:internal>")

        ' The expected exten below shows the dashes dropped and the prefix "0" put in front:
        ' "03-1234-5678" is expected to become "00312345678".
        Dim log As String = Logged(Sub() RunProgram("AMIDialer.exe", "tel:03-1234-5678"))

        Assert.Equal("Originate channel=[SIP/201] context=[office] exten=[00312345678] variable=[SIPADDHEADER=Alert-Info: <urn:alert:tone:internal>]",
                     server.StandardOutput.ReadLine())
        Assert.Contains("[Trc]: ダイヤル発信依頼が成功しました。ダイヤル=[00312345678]", log)

        Settings.IniSetAlertInfo("")
        RunProgram("AMIDialer.exe", "callto:+81-3-1234-5678")
        ' "+81-3-1234-5678" is expected as "081312345678": plus sign and dashes gone, prefix "0"
        ' added. With Alert-Info empty, no variable is expected.
        Assert.Equal("Originate channel=[SIP/201] context=[office] exten=[081312345678] variable=[]", server.StandardOutput.ReadLine())
    End Sub

    <Fact>
    Public Sub FailedDialReturnsFalseAndIsLogged()
        Dim wrongSecret As String = Logged(Sub() Assert.False(AMIDialer.AMI.AMIDial("127.0.0.1", User, "wrong", port, "SIP/201", "default", "0312345678", "")))
        Assert.Contains("[Err]: AMIへログインできませんでした。", wrongSecret)

        Dim refused As String = Logged(Sub() Assert.False(AMIDialer.AMI.AMIDial("127.0.0.1", User, Secret, port, "", "default", "0312345678", "")))
        Assert.Contains("[Err]: ダイヤル発信依頼が失敗しました。ダイヤル=[0312345678]", refused)

        ' A server whose greeting names another version.
        Dim other As New TcpListener(IPAddress.Loopback, 0)
        other.Start()
        Dim greeting As Byte() = Encoding.ASCII.GetBytes("Asterisk Call Manager/2.0.0" & vbCrLf)
        Dim greeter As Task = Task.Run(Sub()
                                           Using client As TcpClient = other.AcceptTcpClient()
                                               client.GetStream().Write(greeting, 0, greeting.Length)
                                               ' ReadByte keeps the connection open until the
                                               ' dialer sends a byte or closes, and returns -1 on
                                               ' close.
                                               client.GetStream().ReadByte()
                                           End Using
                                       End Sub)
        Dim otherPort As Integer = CType(other.LocalEndpoint, IPEndPoint).Port
        Dim otherVersion As String = Logged(Sub() Assert.False(AMIDialer.AMI.AMIDial("127.0.0.1", User, Secret, otherPort, "SIP/201", "default", "0312345678", "")))
        Assert.Contains("[Err]: ソケットオープンに対してAMIが応答しません。", otherVersion)
        ' Waiting surfaces any exception thrown inside the greeter task.
        greeter.Wait()
        other.Stop()
    End Sub

End Class
