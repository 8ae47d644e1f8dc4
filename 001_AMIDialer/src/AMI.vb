' Places one outgoing call through an Asterisk Manager Interface session over TCP. AMIDial
' connects, checks the server banner, logs in, sends an Originate action and logs off. It stops
' with False at the first reply that lacks the expected text. RcvMessage does every read,
' gathering bytes until the reply ends in CRLF or in CRLFCRLF, and passes the text back through a
' ByRef string that AMIDial tests after each send. Problems are written to the shared Logger
' rather than thrown.
Imports System.Net.Sockets
Imports System.Text
Imports System.IO

Module AMI
    'AMI経由DIALテスト
    Private Logger As New Logger

    ''' <summary>
    ''' Returns True only when the banner, login and originate replies all match; a logoff reply
    ''' without Goodbye is logged but still leaves True. Any exception lands in the Catch, which
    ''' logs and returns False. The Finally closes stream and client on every path, the early
    ''' Returns included.
    ''' </summary>
    Function AMIDial(ByVal host As String, ByVal user As String, ByVal password As String, ByVal port As Integer, ByVal channel As String, ByVal context As String, ByVal extention As String, ByVal sipheader As String) As Boolean

        Logger.FileBaseName = "AMIDialer"

        'AMI規定テキスト
        Dim llogin As String = "action: login" & vbCrLf
        Dim llogoff As String = "action: logoff" & vbCrLf
        Dim user_str As String = "username: " & user & vbCrLf
        Dim pass_str As String = "secret: " & password & vbCrLf
        Dim evnt_str As String = "events: off" & vbCrLf

        'TCPオブジェクトの宣言
        Dim tcp As TcpClient = Nothing
        Dim ns As NetworkStream = Nothing
        'データ送受信用byte配列
        Dim sndData As Byte()
        'データ格納用文字列
        Dim rcvString As String = ""
        Dim allString As String = ""

        AMIDial = True

        Try
            tcp = New TcpClient()
            tcp.ReceiveTimeout = 2000
            tcp.Connect(host, port)

            ns = tcp.GetStream()
            ' Each Read in RcvMessage is bounded by this timeout. A silent server makes Read
            ' throw; RcvMessage logs it and hands back what it has, and the Contains check that
            ' follows then fails.
            ns.ReadTimeout = 1000

            '初期受信
            Call RcvMessage(ns, rcvString, 1)
            '受信データを検証
            If (rcvString.Contains("Asterisk Call Manager/1.3")) Then
            Else
                Logger.Alerm("ソケットオープンに対してAMIが応答しません。")
                Return False
            End If

            'Login発信=認証
            allString = llogin + user_str + pass_str + evnt_str + vbCrLf
            ' The trailing extra vbCrLf leaves a blank line, which is what ends an action in AMI;
            ' the text is sent encoded with code page 932.
            sndData = System.Text.Encoding.GetEncoding(932).GetBytes(allString)
            ns.Write(sndData, 0, sndData.Length)

            '結果受信
            Call RcvMessage(ns, rcvString, 2)
            '受信データを検証
            If (rcvString.Contains("Response: Success")) Then
            Else
                Logger.Alerm("AMIへログインできませんでした。" + vbCrLf + rcvString)
                Return False
            End If


            'DIAL発信起動
            'AMI規定コマンド
            allString = "action: originate" & vbCrLf
            allString += "channel: " & channel & vbCrLf
            allString += "context: " & context & vbCrLf
            allString += "exten: " & extention & vbCrLf
            allString += "priority: 1" & vbCrLf
            allString += "callerid: SystemCall" & vbCrLf
            ' With async yes the server answers once the request is queued rather than after the
            ' call connects, so the Success checked below does not mean the call went through;
            ' timeout is in milliseconds for the first channel to answer.
            allString += "async: yes" & vbCrLf
            allString += "timeout: 30000" & vbCrLf
            If sipheader <> "" Then
                allString += "Variable: " & sipheader & vbCrLf
            End If
            allString += vbCrLf
            sndData = System.Text.Encoding.GetEncoding(932).GetBytes(allString)
            ns.Write(sndData, 0, sndData.Length)

            '結果受信
            Call RcvMessage(ns, rcvString, 2)
            '受信データを検証
            If (rcvString.Contains("Response: Success")) Then
                Logger.Trace("ダイヤル発信依頼が成功しました。ダイヤル=[" & extention & "]")
            Else
                Logger.Alerm("ダイヤル発信依頼が失敗しました。ダイヤル=[" & extention & "]" + vbCrLf + rcvString)
                Return False
            End If

            'ログオフ処理 正常時規定パラメータ解析
            allString = llogoff + vbCrLf
            sndData = System.Text.Encoding.GetEncoding(932).GetBytes(allString)
            ns.Write(sndData, 0, sndData.Length)

            '結果受信
            Call RcvMessage(ns, rcvString, 1)
            '受信データを検証
            If (rcvString.Contains("Response: Goodbye")) Then
            Else
                Logger.Alerm("AMIからのログオフに失敗しました。" + vbCrLf + rcvString)
                '結果だけなので以降の処理は続ける
            End If

        Catch ex As System.Exception
            ' The Replace hides the secret line when the failing send was the login; rcvString is
            ' the last reply received, possibly partial.
            Logger.Alerm("AMIでソケット通信エラーが発生しました。" + vbCrLf + "送信データ[" + allString.Replace(pass_str, "secret: ****" & vbCrLf) + "]" + vbCrLf + "受信データ[" + rcvString + "]" + vbCrLf + "エラーメッセージ[" + ex.Message + "]")
            Return False

        Finally
            If ns IsNot Nothing Then ns.Close()
            If tcp IsNot Nothing Then tcp.Close()

        End Try

    End Function

    ''' <summary>
    ''' Reads from ns into strRcvData and returns the byte count. intEndCheck 1 stops at a trailing
    ''' CRLF and 2 at a trailing CRLFCRLF; any other value reads until Read returns 0 or throws.
    ''' Exceptions, timeouts included, are logged here and not rethrown, so the caller always
    ''' receives what was gathered, possibly an empty string.
    ''' </summary>
    Private Function RcvMessage(ByRef ns As NetworkStream, ByRef strRcvData As String, ByVal intEndCheck As Integer) As Integer

        ' New Byte(1024) holds 1025 bytes, since VB takes the upper bound.
        Dim rcvBytes As Byte() = New Byte(1024) {}
        Dim rcv_num As Integer
        Dim msRcvData As New MemoryStream()

        Try
            Do

                rcv_num = ns.Read(rcvBytes, 0, rcvBytes.Length)
                If rcv_num <= 0 Then
                    Exit Do
                End If

                msRcvData.Write(rcvBytes, 0, rcv_num)

                Select Case intEndCheck
                    Case 1
                        ' The check looks at the end of everything gathered, not just the last
                        ' chunk, so a terminator split over two reads still counts: a chunk ending
                        ' in 13 followed by one holding only 10 ends the loop.
                        If msRcvData.ToArray.Length >= 2 AndAlso _
                            (msRcvData.ToArray(msRcvData.ToArray.Length - 2) = 13 And _
                            msRcvData.ToArray(msRcvData.ToArray.Length - 1) = 10) Then
                            Exit Do
                        End If
                    Case 2
                        If msRcvData.ToArray.Length >= 4 AndAlso _
                            (msRcvData.ToArray(msRcvData.ToArray.Length - 4) = 13 And _
                            msRcvData.ToArray(msRcvData.ToArray.Length - 3) = 10 And _
                            msRcvData.ToArray(msRcvData.ToArray.Length - 2) = 13 And _
                            msRcvData.ToArray(msRcvData.ToArray.Length - 1) = 10) Then
                            Exit Do
                        End If
                    Case Else
                End Select

            Loop

        Catch ex As Exception
            Logger.Alerm("AMIで受信タイムアウトを含むソケット通信エラーが発生しました。" + vbCrLf + "エラーメッセージ[" + ex.Message + "]")

        End Try

        strRcvData = Encoding.GetEncoding("UTF-8").GetString(msRcvData.ToArray)

        RcvMessage = msRcvData.ToArray.Length

        msRcvData.Close()

    End Function

End Module
