' Command-line tool that backs up, registers and restores the Windows URI scheme entries for
' callto and tel under HKEY_CLASSES_ROOT. For each scheme, SaveRegist records the current icon and
' open command in the INI backup through Common. Regist then points the scheme at this program's
' dialer executable. UnRegist puts the recorded values back, or deletes the scheme if it did not
' exist at backup time. UnRegist depends on the key entry that SaveRegist wrote, so a backup must
' come before a restore for anything to be undone.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports RegiProtocol.Common

Module RegiProtocol
    'アプリケーションパス
    Private apppath As String = Application.StartupPath

    Sub Main()
        ' Index 0 holds the executable path, so four entries mean three arguments: the method
        ' name, the callto action and the tel action.
        Dim arguments = Environment.GetCommandLineArgs()

        ' Any other argument count leaves both schemes untouched.
        If arguments.Length = 4 Then

            'call先
            Dim callto As String = arguments(2)
            ' The string is compared with integer cases, so it is converted to a number first. 0
            ' restores, 1 backs up and then registers, 9 only backs up, and any other number does
            ' nothing. For example, the arguments Foo 1 0 make callto open FooDialer.exe and
            ' restore tel.
            Select Case callto
                Case 0
                    UnRegist(arguments(1), "callto")
                Case 1
                    ' The backup has to run before Regist. Otherwise it would find this program's
                    ' own values, which it skips, and the original values would never be recorded.
                    SaveRegist(arguments(1), "callto")
                    Regist(arguments(1), "callto")
                Case 9
                    SaveRegist(arguments(1), "callto")
            End Select

            'tel先
            Dim tel As String = arguments(3)
            Select Case tel
                Case 0
                    UnRegist(arguments(1), "tel")
                Case 1
                    SaveRegist(arguments(1), "tel")
                    Regist(arguments(1), "tel")
                Case 9
                    SaveRegist(arguments(1), "tel")
            End Select

        End If

    End Sub

    Private Function SaveRegist(ByVal method As String, ByVal key As String) As Boolean
        Dim RegistryKeyObj As RegistryKey = Nothing

        Dim RegistryIcon As String = ""
        Dim RegistryCommand As String = ""

        'URIスキーム情報をiniファイルに保存
        'まずはデフォルトに登録
        RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key, True)
        ' A missing scheme is recorded as "no" with an empty icon and command, so a later UnRegist
        ' deletes the whole scheme.
        If RegistryKeyObj Is Nothing Then
            IniSetKey(key, "no")
            IniSetDefaultIcon(key, "")
            IniSetCommand(key, "")
            'コールトゥの登録情報なし
            Return True
        End If
        RegistryKeyObj.Close()
        ' A "no" from an earlier run is kept, like the icon and command below.
        If IniGetKey(key) <> "no" Then IniSetKey(key, "yes")

        'デフォルトアイコン登録を確認する
        'まずはiniファイルから取得
        RegistryIcon = IniGetDefaultIcon(key)
        ' Only the first foreign icon is recorded. Once the INI holds a value, later runs leave it
        ' alone, so registering again cannot overwrite the backup.
        If RegistryIcon.Length = 0 Then
            '無ければデフォルト
            RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key & "\DefaultIcon", True)
            If RegistryKeyObj Is Nothing Then
                RegistryIcon = ""
            Else
                ' The empty string passed as the default is returned when the key has no default
                ' value.
                RegistryIcon = DirectCast(RegistryKeyObj.GetValue("", ""), String)
                RegistryKeyObj.Close()
            End If
            'レジストリに保存されているデータが自身のdefaultIconと異なれば、保存
            If RegistryIcon <> (apppath & "\" & method & "Dialer.exe,0") Then
                'iniファイルに保存
                IniSetDefaultIcon(key, RegistryIcon)
            End If
        End If

        'コマンドラインを確認する
        'まずはiniファイルから取得
        RegistryCommand = IniGetCommand(key)
        ' Same rule as for the icon. If the command key is missing, it is created empty here. An
        ' empty command leaves the INI entry unset, so the next run checks the registry again.
        If RegistryCommand.Length = 0 Then
            '無ければデフォルト
            RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key & "\shell\open\command", True)
            If RegistryKeyObj Is Nothing Then
                RegistryKeyObj = Registry.ClassesRoot.CreateSubKey(key & "\shell\open\command")
                RegistryCommand = ""
            Else
                RegistryCommand = DirectCast(RegistryKeyObj.GetValue("", ""), String)
                RegistryKeyObj.Close()
            End If
            'レジストリに保存されているデータが自身のcommandと異なれば、保存
            If RegistryCommand <> """" & apppath & "\" & method & "Dialer.exe"" ""%1""" Then
                'iniファイルに保存
                IniSetCommand(key, RegistryCommand)
            End If
        End If
        Return True
    End Function
    Private Function Regist(ByVal method As String, ByVal key As String) As Boolean
        Dim RegistryKeyObj As RegistryKey = Nothing

        '無条件に自身のURIスキームを登録
        RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key, True)
        If RegistryKeyObj Is Nothing Then
            RegistryKeyObj = Registry.ClassesRoot.CreateSubKey(key)
            ' The empty URL Protocol value is what marks the key as a URI scheme for the Windows
            ' shell. An existing scheme key keeps its values.
            RegistryKeyObj.SetValue("", "URL:CallTo Protocol")
            RegistryKeyObj.SetValue("URL Protocol", "")
        End If
        RegistryKeyObj.Close()

        'デフォルトアイコン
        RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key & "\DefaultIcon", True)
        If RegistryKeyObj Is Nothing Then
            RegistryKeyObj = Registry.ClassesRoot.CreateSubKey(key & "\DefaultIcon")
        End If
        RegistryKeyObj.SetValue("", apppath & "\" & method & "Dialer.exe,0")
        RegistryKeyObj.Close()

        'コマンドライン
        RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key & "\shell\open\command", True)
        If RegistryKeyObj Is Nothing Then
            RegistryKeyObj = Registry.ClassesRoot.CreateSubKey(key & "\shell\open\command")
        End If
        ' The shell replaces %1 with the full URI, so a callto link becomes, for example,
        ' "C:\App\FooDialer.exe" "callto:123".
        RegistryKeyObj.SetValue("", """" & apppath & "\" & method & "Dialer.exe"" ""%1""")
        RegistryKeyObj.Close()

        Return True
    End Function
    Private Function UnRegist(ByVal method As String, ByVal key As String) As Boolean
        Dim RegistryKeyObj As RegistryKey = Nothing
        Dim RegistryIcon As String = ""
        Dim RegistryCommand As String = ""

        'iniファイルに保存されているデフォルトアイコンに戻す
        'アイコン
        Dim existedBefore As String = ""

        existedBefore = IniGetKey(key)
        ' Empty means SaveRegist never ran for this scheme, so there is nothing to undo.
        If existedBefore = "" Then
            'コールトゥの登録情報なし
            Return True
        ElseIf existedBefore = "no" Then
            'コールトゥの登録情報無し
            RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key, False)
            ' The scheme did not exist at backup time, so the whole tree is removed, including
            ' this program's entries.
            If RegistryKeyObj IsNot Nothing Then
                RegistryKeyObj.Close()
                Registry.ClassesRoot.DeleteSubKeyTree(key)
            End If
            Return True
        End If

        'URI再登録
        RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key, True)
        ' The scheme existed at backup time, so it is recreated if it has been deleted since.
        If RegistryKeyObj Is Nothing Then
            RegistryKeyObj = Registry.ClassesRoot.CreateSubKey(key)
            RegistryKeyObj.SetValue("", "URL:CallTo Protocol")
            RegistryKeyObj.SetValue("URL Protocol", "")
        End If
        RegistryKeyObj.Close()

        'デフォルトアイコン
        RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key & "\DefaultIcon", True)
        If RegistryKeyObj Is Nothing Then
            RegistryKeyObj = Registry.ClassesRoot.CreateSubKey(key & "\DefaultIcon")
            RegistryIcon = ""
        Else
            RegistryIcon = DirectCast(RegistryKeyObj.GetValue("", ""), String)
        End If
        '自身のdefaultIconであれば、iniファイルの内容に戻す
        If RegistryIcon = apppath & "\" & method & "Dialer.exe,0" Then
            ' The restore happens only while the icon is still this program's, so an icon set
            ' later by another program is left alone. The INI value is empty when the original
            ' icon was already this program's, and in that case the icon is cleared.
            RegistryIcon = IniGetDefaultIcon(key)
            RegistryKeyObj.SetValue("", RegistryIcon)
        End If
        RegistryKeyObj.Close()

        'コマンドライン
        RegistryKeyObj = Registry.ClassesRoot.OpenSubKey(key & "\shell\open\command", True)
        If RegistryKeyObj Is Nothing Then
            RegistryKeyObj = Registry.ClassesRoot.CreateSubKey(key & "\shell\open\command")
            RegistryCommand = ""
        Else
            RegistryCommand = DirectCast(RegistryKeyObj.GetValue("", ""), String)
        End If
        '自身のcommandであれば、iniファイルの内容に戻す
        If RegistryCommand = """" & apppath & "\" & method & "Dialer.exe"" ""%1""" Then
            ' The command follows the same rule: it is restored only while it is still this
            ' program's, and an empty backup clears it.
            RegistryCommand = IniGetCommand(key)
            RegistryKeyObj.SetValue("", RegistryCommand)
        End If
        RegistryKeyObj.Close()

        Return True
    End Function
End Module
