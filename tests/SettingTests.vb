Imports Xunit
Imports Settings = Setting.Common

''' <summary>
''' The settings window itself, shown under the X display as Setting.exe shows it.
''' </summary>
Public Class SettingTests
    Implements IDisposable

    ''' <summary>
    ''' The field initializer runs before the constructor's Reset, so the window exists before the
    ''' settings are cleared. Each test writes its settings first and only then calls Show.
    ''' </summary>
    Private ReadOnly window As New Setting.Setting

    Public Sub New()
        Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        window.Dispose()
    End Sub

    Private Function TextBoxes() As String()
        ' Both expected arrays list their values in this box order.
        Return {window.txtTelNo.Text, window.txtContext.Text, window.txtSipIp.Text, window.txtSipUser.Text,
                window.txtSipPass.Text, window.txtSipPort.Text, window.txtAlertInfo.Text, window.txtPrefix.Text}
    End Function

    <Fact>
    Public Sub OpeningOnANewMachineShowsTheDefaults()
        window.Show()

        ' These are the values expected when neither settings file exists.
        Assert.Equal({"", "default", "127.0.0.1", "mark", "mysecret", "5038", "", ""}, TextBoxes())
        Assert.True(window.rdoCheck1.Checked)
        Assert.True(window.rdoMenu2.Checked)
        Assert.False(window.chkCallto.Checked)
        Assert.False(window.chkTel.Checked)
    End Sub

    <Fact>
    Public Sub OpeningShowsWhatIsSaved()
        Settings.IniSetTelno("SIP/201")
        Settings.IniSetContext("office")
        Settings.IniSetSipip("127.0.0.2")
        Settings.IniSetSipUser("dialer")
        Settings.IniSetSipPass("s3cret")
        Settings.IniSetSipPort("5039")
        Settings.IniSetAlertInfo("<urn:alert>")
        Settings.IniSetPrefix("0")
        ' Per the assertions below, dialog "1" selects rdoCheck2 and position "0" selects
        ' rdoMenu1.
        Settings.IniSetDialog("1")
        Settings.IniSetPosition("0")
        ' callto points at the dialer and should show checked; tel points at another program and
        ' should stay unchecked.
        SetHandler("callto", DialerIcon, DialerCommand)
        SetHandler("tel", "/opt/phone/phone.exe,0", """/opt/phone/phone.exe"" ""%1""")

        window.Show()

        Assert.Equal({"SIP/201", "office", "127.0.0.2", "dialer", "s3cret", "5039", "<urn:alert>", "0"}, TextBoxes())
        Assert.True(window.rdoCheck2.Checked)
        Assert.True(window.rdoMenu1.Checked)
        Assert.True(window.chkCallto.Checked)
        Assert.False(window.chkTel.Checked)
    End Sub

    <Fact>
    Public Sub BasicApplySavesTheBoxes()
        window.Show()
        window.txtTelNo.Text = "SIP/202"
        window.txtContext.Text = "sales"
        window.txtSipIp.Text = "127.0.0.1"
        window.txtSipUser.Text = "dialer"
        window.txtSipPass.Text = "s3cret"
        window.txtSipPort.Text = "5040"
        window.txtAlertInfo.Text = "<urn:alert>"
        window.txtPrefix.Text = "9"
        window.rdoCheck2.Checked = True
        window.rdoMenu1.Checked = True

        window.btnBasicApply.PerformClick()

        ' The port is left out here because its getter is compared as a number in the next
        ' assertion.
        Assert.Equal({"SIP/202", "sales", "127.0.0.1", "dialer", "s3cret", "<urn:alert>", "9"},
                     {Settings.IniGetTelno(), Settings.IniGetContext(), Settings.IniGetSipip(), Settings.IniGetSipUser(),
                      Settings.IniGetSipPass(), Settings.IniGetAlertInfo(), Settings.IniGetPrefix()})
        ' rdoCheck2 is expected to save dialog 1 and rdoMenu1 position 0, the same mapping the
        ' opening test reads back.
        Assert.Equal({5040, 1, 0}, {Settings.IniGetSipPort(), Settings.IniGetDialog(), Settings.IniGetPosition()})
    End Sub

    <Fact>
    Public Sub ExtensionApplyLinksBothSchemesToTheDialerBesideIt()
        window.Show()
        ' The extension tab is selected before its check boxes are set and its Apply button is
        ' clicked.
        window.tabCtl.SelectedTab = window.tabExten
        window.chkCallto.Checked = True
        window.chkTel.Checked = True

        window.btnExtenApply.PerformClick()

        ' Both schemes should end up on DialerCommand, the AMIDialer.exe that stands in bin beside
        ' the tests.
        Assert.Equal(DialerCommand, RegistryValue("callto\shell\open\command"))
        Assert.Equal(DialerCommand, RegistryValue("tel\shell\open\command"))
    End Sub

End Class
