' Settings form that fills its controls from the Ini-prefixed getters on load, writes them back
' through the matching setters on basic apply, and manages the callto and tel URL protocol
' handlers. On load, the protocol checkboxes are set by comparing each protocol's registered open
' command with the dialer path. Extension apply does not touch the registry itself. It launches
' RegiProtocol.exe elevated, passing the method value and two 0/1 flags, and waits for it to
' finish.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Public Class Setting
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Private Shared Function SendMessage(ByVal hWnd As System.Runtime.InteropServices.HandleRef, _
     ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ' BCM_SETSHIELD (0x0000160C)をコード中に記述している箇所がある
    Private Const BCM_FIRST As Integer = &H1600 'Normal button
    ''' <summary>
    ''' 0x1600 + 0xC = 0x160C, the Win32 message that draws the elevation shield on a button.
    ''' </summary>
    Private Const BCM_SETSHIELD As Integer = (BCM_FIRST + &HC)

    Public gPcIp As String

    Private Sub Setting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strDirName As String
        Dim strMethod As String

        strDirName = Application.StartupPath
        strMethod = IniGetMethod()

        txtTelNo.Text = IniGetTelno
        txtContext.Text = IniGetContext
        txtSipIp.Text = IniGetSipip
        txtSipUser.Text = IniGetSipUser()
        txtSipPass.Text = IniGetSipPass()
        txtSipPort.Text = IniGetSipPort().ToString
        txtAlertInfo.Text = IniGetAlertInfo()
        txtPrefix.Text = IniGetPrefix()

        If IniGetDialog() = 0 Then
            rdoCheck1.Checked = True
        Else
            rdoCheck2.Checked = True
        End If

        If IniGetPosition() = 0 Then
            rdoMenu1.Checked = True
        Else
            rdoMenu2.Checked = True
        End If

        ' Ticked only on an exact string match. For example, with method "X" the command must be
        ' "<StartupPath>\XDialer.exe" "%1", including both pairs of quotes, or the box is cleared.
        If GetRegiCommand("callto") = """" & strDirName & "\" & strMethod & "Dialer.exe"" ""%1""" Then
            chkCallto.Checked = True
        Else
            chkCallto.Checked = False
        End If

        If GetRegiCommand("tel") = """" & strDirName & "\" & strMethod & "Dialer.exe"" ""%1""" Then
            chkTel.Checked = True
        Else
            chkTel.Checked = False
        End If

        ' The button must use the system style for the shield message to have any effect. The
        ' shield marks this button because its action runs elevated.
        btnExtenApply.FlatStyle = FlatStyle.System
        SendMessage(New System.Runtime.InteropServices.HandleRef(btnExtenApply, btnExtenApply.Handle), BCM_SETSHIELD, System.IntPtr.Zero, New IntPtr(&H1))
    End Sub

    Private Sub btnBasicApply_Click(sender As Object, e As EventArgs) Handles btnBasicApply.Click
        IniSetTelno(txtTelNo.Text)
        IniSetContext(txtContext.Text)
        IniSetSipip(txtSipIp.Text)
        IniSetSipUser(txtSipUser.Text)
        IniSetSipPass(txtSipPass.Text)
        IniSetSipPort(txtSipPort.Text)
        IniSetAlertInfo(txtAlertInfo.Text)
        IniSetPrefix(txtPrefix.Text)

        ' The first radio is saved as "0" and any other choice as "1", matching the = 0 test used
        ' in Load.
        If rdoCheck1.Checked = True Then
            IniSetDialog("0")
        Else
            IniSetDialog("1")
        End If

        If rdoMenu1.Checked = True Then
            IniSetPosition("0")
        Else
            IniSetPosition("1")
        End If
    End Sub

    Private Sub btnExtenApply_Click(sender As Object, e As EventArgs) Handles btnExtenApply.Click
        Dim strExe As String
        Dim PRCS As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo
        Dim strMethod As String

        strExe = Application.StartupPath & "\RegiProtocol.exe"
        strMethod = IniGetMethod()

        If Not File.Exists(strExe) Then
            MsgBox("必要なアプリケーションが見つかりません。再インストールを行ってください。" & vbCrLf & strExe)
            Exit Sub
        End If

        PRCS.UseShellExecute = True
        PRCS.FileName = strExe
        ' The runas verb asks for elevation, and it works only because UseShellExecute is True.
        PRCS.Verb = "runas"

        ' Arguments are the method, then the callto flag, then the tel flag. For example, only
        ' callto ticked gives "X 1 0".
        If chkCallto.Checked = True Then
            If chkTel.Checked = True Then
                PRCS.Arguments = strMethod & " 1 1"
            Else
                PRCS.Arguments = strMethod & " 1 0"
            End If
        Else
            If chkTel.Checked = True Then
                PRCS.Arguments = strMethod & " 0 1"
            Else
                PRCS.Arguments = strMethod & " 0 0"
            End If
        End If

        ' The error dialog is attached to a window only when this form is hosted inside a parent
        ' form.
        If Me.ParentForm IsNot Nothing Then
            PRCS.ErrorDialog = True
            PRCS.ErrorDialogParentHandle = Me.ParentForm.Handle
        End If

        Try
            Using helper As Process = Process.Start(PRCS)
                ' Blocks the UI until the helper exits, so a following load reflects the new
                ' registry state.
                helper.WaitForExit()
            End Using

        Catch ex As Win32Exception
            ' A Win32Exception arises, for instance, when the elevation prompt is declined.
            MsgBox("適用できませんでした。")
        End Try

    End Sub

    Private Function GetRegiCommand(ByVal key As String) As String
        Dim reg As RegistryKey = Nothing

        ' Opened read-only. A missing key yields "", so the checkbox stays unticked.
        reg = Registry.ClassesRoot.OpenSubKey(key & "\shell\open\command", False)

        If reg Is Nothing Then
            Return ""
        Else
            Dim v As String = DirectCast(reg.GetValue("", ""), String)  '読み込めなかった時は空文字
            reg.Close()
            Return v
        End If
    End Function

End Class
