' Entry point that dials one number given on the command line, using INI settings read through
' Common, and shows a message box when AMIDial fails.
Imports System.Text.RegularExpressions

Module AMIDialer
    Public Sub Main()

        '複数あった場合、2つめのパラメータを処理する
        Dim tels As String() = Environment.GetCommandLineArgs
        ' GetCommandLineArgs puts the program path first, so Length 2 means exactly one argument;
        ' with none or several, nothing is dialed.
        If tels.Length = 2 Then
            Dim host As String = Common.IniGetSipip
            Dim user As String = Common.IniGetSipUser
            Dim password As String = Common.IniGetSipPass
            Dim port As Integer = Common.IniGetSipPort
            Dim channel As String = Common.IniGetTelno
            Dim context As String = Common.IniGetContext
            ' Non-digits are stripped before the prefix is added: prefix 9 and "(012) 345-678"
            ' give 9012345678.
            Dim extention As String = Common.IniGetPrefix + Regex.Replace(tels(1), "[^0-9]", "")
            Dim alert As String = Common.IniGetAlertInfo
            Dim sipheader As String = ""
            If alert <> "" Then
                sipheader = "SIPADDHEADER=Alert-Info: " + alert
            End If

            ' The phone's own channel rings first. The prefixed number is then dialed in the
            ' configured context.
            If AMIDial(host, user, password, port, channel, context, extention, sipheader) = False Then
                MsgBox("ダイヤル発信時にエラーが発生しました。ダイヤラー設定画面を開き再設定を行ってください。", MsgBoxStyle.OkOnly, "エラー発生")
            End If

        End If

    End Sub
End Module
