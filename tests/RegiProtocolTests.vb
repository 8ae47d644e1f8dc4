Imports Xunit
Imports Settings = Setting.Common

''' <summary>
''' RegiProtocol.exe METHOD CALLTO TEL as a process, in the tests' own registry.
''' </summary>
Public Class RegiProtocolTests

    Private Const EarlierIcon As String = "/opt/phone/phone.exe,0"
    ''' <summary>
    ''' "%1" in the command stands for the link that was opened.
    ''' </summary>
    Private Const EarlierCommand As String = """/opt/phone/phone.exe"" ""%1"""

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub LinkSavesTheEarlierHandlerAndRestoreBringsItBack()
        ' An existing handler for each scheme gives linking something to save and restore.
        SetHandler("callto", EarlierIcon, EarlierCommand)
        SetHandler("tel", EarlierIcon, EarlierCommand)

        ' Arguments are METHOD, CALLTO and TEL; here 1 links both schemes.
        RunProgram("RegiProtocol.exe", "AMI 1 1")

        For Each scheme As String In {"callto", "tel"}
            Assert.Equal(DialerCommand, RegistryValue(scheme & "\shell\open\command"))
            Assert.Equal(DialerIcon, RegistryValue(scheme & "\DefaultIcon"))
            ' The saved copy records "yes" for a scheme that existed before linking, along with
            ' its old icon and command.
            Assert.Equal("yes", Settings.IniGetKey(scheme))
            Assert.Equal(EarlierIcon, Settings.IniGetDefaultIcon(scheme))
            Assert.Equal(EarlierCommand, Settings.IniGetCommand(scheme))
        Next

        ' 0 restores the saved handler in place of the dialer.
        RunProgram("RegiProtocol.exe", "AMI 0 0")

        For Each scheme As String In {"callto", "tel"}
            Assert.Equal(EarlierCommand, RegistryValue(scheme & "\shell\open\command"))
            Assert.Equal(EarlierIcon, RegistryValue(scheme & "\DefaultIcon"))
        Next
    End Sub

    <Fact>
    Public Sub RestoreRemovesASchemeThatWasNotThereBefore()
        ' On a first run there is no data folder yet; linking again, as a reinstall does, keeps "no".
        IO.Directory.Delete(DataFolder, True)
        ' TEL 0 leaves tel as it was, and after Reset it does not exist.
        RunProgram("RegiProtocol.exe", "AMI 1 0")
        RunProgram("RegiProtocol.exe", "AMI 1 0")
        Assert.Equal("no", Settings.IniGetKey("callto"))
        Assert.Equal(DialerCommand, RegistryValue("callto\shell\open\command"))
        Assert.Null(RegistryValue("tel"))

        RunProgram("RegiProtocol.exe", "AMI 0 0")
        ' Restoring a scheme saved as "no" deletes its key instead of writing old values back.
        Assert.Null(RegistryValue("callto"))
        Assert.Null(RegistryValue("tel"))
    End Sub

    <Fact>
    Public Sub NineOnlySaves()
        SetHandler("callto", EarlierIcon, EarlierCommand)

        ' 9 records the current state of both schemes and changes no registry key.
        RunProgram("RegiProtocol.exe", "AMI 9 9")

        Assert.Equal("yes", Settings.IniGetKey("callto"))
        Assert.Equal(EarlierCommand, Settings.IniGetCommand("callto"))
        Assert.Equal(EarlierCommand, RegistryValue("callto\shell\open\command"))
        Assert.Equal("no", Settings.IniGetKey("tel"))
        Assert.Null(RegistryValue("tel"))
    End Sub

End Class
